' Stand-in for the audio module (a device, not to be had here): answers Audio Transfer's commands
' on its end of the serial line, keeping its memory while it runs.
' Start: mono Modulo.exe <path of its end of the line> [memories, one digit, 1 when left out]
Module Modulo
    Private Const FINE As Byte = 170 ' Frm_Menu's end-of-reply mark
    Private Const BYTE_MEMORIA As Integer = 1024 * 129
    Private Const VUOTO As Byte = 255
    Private Lettura As IO.FileStream
    Private Scrittura As IO.FileStream
    Private Memoria() As Byte
    Private ReadOnly Tracce As New List(Of Integer) ' where each track starts
    Private Libero As Integer ' first byte after the last track

    Sub Main(args() As String)
        Dim Memorie As Char = If(args.Length > 1, args(1)(0), "1"c)
        ReDim Memoria(CInt(CStr(Memorie)) * BYTE_MEMORIA - 1)
        Cancella(0)
        ' Two streams: a single Mono FileStream used both ways sends back bytes that it had read.
        Lettura = New IO.FileStream(args(0), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        Scrittura = New IO.FileStream(args(0), IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite)
        Console.WriteLine("Modulo audio su " & args(0) & ", " & Memorie & " memorie")
        Dim Comando(0) As Byte
        Do
            If Lettura.Read(Comando, 0, 1) = 0 Then
                Threading.Thread.Sleep(5)
                Continue Do
            End If
            Console.WriteLine("Comando " & ChrW(Comando(0)))
            Select Case ChrW(Comando(0))
                Case "I"c
                    ' Name from the 7th character, description from the 28th, memory count at the 69th.
                    Rispondi("ID:   " & "Modulo di prova 001" & ", " & "Registratore seriale" & New String("-"c, 21) & Memorie)
                Case "R"c
                    Invia(Memoria)
                Case "W"c
                    Rispondi("OK")
                    Ricevi_Traccia()
                Case "E"c
                    Cancella(0)
                    Tracce.Clear()
                    Rispondi("OK")
                Case "e"c
                    If Tracce.Count > 0 Then
                        Cancella(Tracce(Tracce.Count - 1))
                        Tracce.RemoveAt(Tracce.Count - 1)
                    End If
                    Rispondi("OK")
            End Select
        Loop
    End Sub

    ''' <summary>Blanks the memory from Inizio on; that is then the first free byte.</summary>
    Private Sub Cancella(Inizio As Integer)
        For i As Integer = Inizio To Memoria.Length - 1
            Memoria(i) = VUOTO
        Next
        Libero = Inizio
    End Sub

    ''' <summary>Stores every byte that comes until the line has been quiet for half a second.</summary>
    Private Sub Ricevi_Traccia()
        Dim Inizio As Integer = Libero
        Dim Blocco(4095) As Byte
        Dim Letti As Integer
        Dim Ultimo As Date = Now
        Do While (Now - Ultimo).TotalSeconds < 0.5
            Letti = Lettura.Read(Blocco, 0, Blocco.Length)
            If Letti = 0 Then
                Threading.Thread.Sleep(5)
            Else
                Ultimo = Now
                Letti = Math.Min(Letti, Memoria.Length - Libero)
                Array.Copy(Blocco, 0, Memoria, Libero, Letti)
                Libero += Letti
            End If
        Loop
        If Libero > Inizio Then Tracce.Add(Inizio)
        Console.WriteLine("Traccia di " & (Libero - Inizio) & " byte")
    End Sub

    Private Sub Rispondi(Testo As String)
        Dim Risposta As New List(Of Byte)
        For Each c As Char In Testo
            Risposta.Add(CByte(AscW(c)))
        Next
        Risposta.Add(FINE)
        Invia(Risposta.ToArray())
    End Sub

    Private Sub Invia(Dati() As Byte)
        Scrittura.Write(Dati, 0, Dati.Length)
        Scrittura.Flush()
    End Sub
End Module
