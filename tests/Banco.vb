<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The real Frm_Menu, shown, in a working folder of its own where socat joins COM1 to the module
''' stand-in's end MODULO. Every dialog that opens is accepted, and its text kept in Dialoghi.
''' </summary>
Public Class Banco
    Implements IDisposable

    Public ReadOnly Form As Frm_Menu
    Public ReadOnly Cartella As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Public ReadOnly Dialoghi As New List(Of String)
    Public ReadOnly Modulo As Process
    Private ReadOnly Socat As Process
    Private WithEvents Orologio As New Timer With {.Interval = 100}

    ''' <param name="Memorie">the stand-in's memory count; 0 leaves the line with nobody on it</param>
    Public Sub New(Optional Memorie As Integer = 1, Optional Linea As Boolean = True)
        IO.Directory.CreateDirectory(Cartella)
        Environment.CurrentDirectory = Cartella
        If Linea Then
            Socat = Process.Start("socat", "pty,raw,echo=0,vmin=0,link=COM1 pty,raw,echo=0,vmin=0,link=MODULO")
            Attendi(Function() IO.File.Exists("COM1") AndAlso IO.File.Exists("MODULO"), 5)
        End If
        If Memorie > 0 Then
            Dim Exe As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Banco).Assembly.Location), "Modulo.exe")
            Modulo = Process.Start(New ProcessStartInfo("mono", """" & Exe & """ MODULO " & Memorie) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Modulo.StandardOutput.ReadLine() ' its first line: the line is open
        End If
        Form = New Frm_Menu()
        Form.Show()
        Orologio.Start()
        Attendi(Function() False, 0.2)
    End Sub

    Public Function Ctl(Of T As Control)(Nome As String) As T
        Return CType(Form.Controls.Find(Nome, True)(0), T)
    End Function

    Public Function Log() As String
        Return Ctl(Of TextBox)("TXT_Ricevuto").Text
    End Function

    Public Sub Clicca(Nome As String)
        Ctl(Of Button)(Nome).PerformClick()
    End Sub

    ''' <summary>Pumps the form's messages until the condition holds or the seconds run out.</summary>
    Public Function Attendi(Condizione As Func(Of Boolean), Secondi As Double) As Boolean
        Dim Fine As Date = Now.AddSeconds(Secondi)
        Do Until Condizione()
            If Now > Fine Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(2)
        Loop
        Return True
    End Function

    Public Function AttendiLog(Testo As String, Optional Secondi As Double = 10) As Boolean
        Return Attendi(Function() Log().Contains(Testo), Secondi)
    End Function

    Public Sub Connetti()
        Clicca("BT_Connetti")
        Assert.True(AttendiLog(" memorie;"), Log())
    End Sub

    ''' <summary>Names the file that the form's file dialog (OpenFile or SaveFile) is to accept.</summary>
    Public Sub Scegli(File As String, Dialogo As String)
        CType(Form.GetType().GetProperty(Dialogo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form), FileDialog).FileName = File
    End Sub

    Private Sub Orologio_Tick(sender As Object, e As EventArgs) Handles Orologio.Tick
        Dim Aperto As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot Form AndAlso f.AcceptButton IsNot Nothing)
        If Aperto Is Nothing Then Return
        ' Mono's message box keeps its text in this field.
        Dim Messaggio = Aperto.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dialoghi.Add(Aperto.Text & ": " & If(Messaggio Is Nothing, "", CStr(Messaggio.GetValue(Aperto))))
        Aperto.AcceptButton.PerformClick()
    End Sub

    ''' <summary>Reads the module's whole memory into a new .mbf file and gives its text.</summary>
    Public Function Leggi() As String
        Dim File As String = IO.Path.Combine(Cartella, "lettura" & Dialoghi.Count & ".mbf")
        Scegli(File, "SaveFile")
        Clicca("BT_PulisciLOG")
        Clicca("BT_Lettura")
        Assert.True(AttendiLog("Lettura OK", 30), Log())
        Return IO.File.ReadAllText(File)
    End Function

    Public Sub Scrivi(Contenuto As String)
        Dim File As String = IO.Path.Combine(Cartella, "scrittura" & Dialoghi.Count & ".mbf")
        IO.File.WriteAllText(File, Contenuto)
        Scegli(File, "OpenFile")
        Clicca("BT_PulisciLOG")
        Clicca("BT_Scrittura")
        Assert.True(AttendiLog("Scrittura Terminata"), Log())
        ' The module closes the track once the line has been quiet for half a second.
        Attendi(Function() False, 0.8)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Orologio.Stop()
        Form.Dispose()
        If Modulo IsNot Nothing AndAlso Not Modulo.HasExited Then Modulo.Kill()
        If Socat IsNot Nothing AndAlso Not Socat.HasExited Then Socat.Kill()
        Environment.CurrentDirectory = IO.Path.GetTempPath()
        IO.Directory.Delete(Cartella, True)
    End Sub
End Class
