''' <summary>
''' Gives the startup folder, appends text to the file at PERCORSO_MBF through the shared fs and
''' txt, and waits without freezing the interface. Call Apri_File_Stream_Scrittura before writing to
''' txt and Chiudi_File_Stream afterwards.
''' </summary>
Module Funzioni
    '---------------------------------------
#Region "Percorso del software"

    Public Function Percorso_Software() As String
        Percorso_Software = Application.StartupPath
    End Function

#End Region
    '--------------------------------------
#Region "Scrittura file come stream"

    Public Sub Apri_File_Stream_Scrittura()
        fs = New IO.FileStream(PERCORSO_MBF, IO.FileMode.Append, IO.FileAccess.Write)
        txt = New IO.StreamWriter(fs)
    End Sub

    Public Sub Chiudi_File_Stream()
        txt.Close()
        fs = Nothing : txt = Nothing
    End Sub

#End Region
    '-------------------------------------
#Region "Delay in secondi"
    Public Sub Delay(ByVal dblSecs As Double)
        Const OneSec As Double = 1.0# / (1440.0# * 60.0#)
        Dim dblWaitTil As Date
        dblWaitTil = Now.AddSeconds(OneSec).AddSeconds(dblSecs)
        ' Waits in a loop while DoEvents keeps handling window messages, so the interface still
        ' responds during the wait.
        Do Until Now > dblWaitTil
            Application.DoEvents()
        Loop
    End Sub
#End Region
    '-------------------------------------
End Module
