' Drives a remote unit over a serial port through the MSComm control, using one-letter commands.
' "I" identifies the unit, "R" reads its memory into a file, "W" writes a file to it, "E" erases
' it and "e" erases its last track. Each button stores its command in Variabili.COMANDO and queues
' the letter, which Timer_InvioSeriale sends one character per tick; MSComm1_OnComm then routes
' received characters to Controllo_Comando, which acts according to that stored command.
' Timer_Timeout counts down while an operation runs and is restarted by each character sent and
' each byte read, so silence from the unit ends the operation: as a failure for most commands, as
' the normal end for a read. Button states, the status bar and a bouncing progress bar follow the
' same start and stop points.
Option Explicit On 
Imports System.IO

Public Class Frm_Menu
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts characters received during the current read; at timeout it must exceed
    ''' Variabili.MEMORIE_BYTE for the read to count as OK, and it is reset when a read starts or
    ''' succeeds.
    ''' </summary>
    Private Byte_Letti As Long
    ''' <summary>
    ''' Collects the characters of a reply until the frame-ending character code 170 arrives; during
    ''' a read it holds only the latest character.
    ''' </summary>
    Private Letto_Buffer As String = ""

    ''' <summary>
    ''' Windows Forms and ActiveX controls such as MSComm need a single-threaded apartment, hence
    ''' STAThread on the entry point.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        Application.Run(New Frm_Menu())
    End Sub

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungete il codice di inizializzazione dopo la chiamata a InitializeComponent

    End Sub

#Region " Aggiorna_COM "
    ''' <summary>
    ''' Fills the port list with COM1 up to COM&lt;Num_COM&gt;, e.g. Num_COM = 4 gives COM1 to COM4;
    ''' Inizializza then selects index 0, so this must run first.
    ''' </summary>
    Private Sub Aggiorna_COM()
        Dim Porta As Integer

        ComboCOM.Items.Clear()
        For Porta = 1 To Variabili.Num_COM
            ComboCOM.Items.Add("COM" & CStr(Porta))
        Next Porta
    End Sub
#End Region

#Region " Inizializza "
    Private Sub Inizializza()

        ' The seventh entry of the speed list is the default; its text becomes the baud rate in
        ' the port settings when connecting.
        CMB_Velocita.SelectedIndex = 6
        ComboCOM.SelectedIndex = 0
        ' Sets the gap between the characters sent by Timer_InvioSeriale_Tick.
        Timer_InvioSeriale.Interval = Variabili.SERIALE_RITARDO
        Timout_OnOff(False)
    End Sub
#End Region

#Region " Invio_Seriale "
    ''' <summary>
    ''' Queues the text instead of writing it: Timer_InvioSeriale_Tick sends it one character per
    ''' interval starting at position 1, since Mid is 1-based. Starting the timeout here covers the
    ''' wait before the first tick. If the port is closed nothing is queued or timed, and a new call
    ''' replaces any text still being sent.
    ''' </summary>
    Private Sub Invio_Seriale(ByVal testo As String)

        If MSComm1.PortOpen Then
            Variabili.STR_SERIALE = testo
            Variabili.STR_SERIALE_NUM = 1
            Timout_OnOff(True)
            Timer_InvioSeriale.Enabled = True
        End If

    End Sub
#End Region

#Region " Invio_Seriale_Immediato "
    ''' <summary>
    ''' Writes the whole string at once with no pacing or timeout handling; Leggi_File uses it for
    ''' file blocks and manages the timeout itself.
    ''' </summary>
    Private Sub Invio_Seriale_Immediato(ByVal testo As String)

        If MSComm1.PortOpen Then
            MSComm1.Output = testo
        End If

    End Sub
#End Region

#Region " Timout On/Off "
'OFF = False / ON = True
    Private Sub Timout_OnOff(ByVal valore As Boolean)
        ' Both branches reload TIMOUT_RIMANENTE from Variabili.TIMOUT divided by 1000, e.g. 5000
        ' gives 5, the count shown as seconds; CInt rounds halves to even, so 2500 gives 2.
        ' Calling it with True while running restarts the countdown, which is how each sent or
        ' read character keeps an operation alive.
        Const ON_ = True
        Const OFF_ = False

        Select Case valore
            Case OFF_
                ' Off also stops the progress animation through Operazione_In_Corso, but it does
                ' not clear Variabili.COMANDO, so Timer_Timeout_Tick can still read the command
                ' after calling this.
                Timer_Timeout.Enabled = False
                Operazione_In_Corso(False, "")
                StatusBar_Timout.Text = ""
                StatusBar_Operazione.Text = ""
                Variabili.TIMOUT_RIMANENTE = CInt(Variabili.TIMOUT / 1000)
            Case ON_
                Variabili.TIMOUT_RIMANENTE = CInt(Variabili.TIMOUT / 1000)
                StatusBar_Timout.Text = "Timeout: " & CStr(Variabili.TIMOUT_RIMANENTE) & " secondi"
                Timer_Timeout.Enabled = True
                Operazione_In_Corso(True, "")
        End Select


    End Sub
#End Region

#Region " Inizializza COM "
    Private Sub Inizializza_COM()

        ' RThreshold = 1 raises OnComm for every received character and InputLen = 1 makes each
        ' Input read return one character, which the per-character handling in MSComm1_OnComm
        ' relies on. No flow control is used.
        MSComm1.RThreshold = 1
        MSComm1.Handshaking = MSCommLib.HandshakeConstants.comNone
        MSComm1.InputLen = 1

    End Sub
#End Region

#Region " Aggiorna Pulsanti "
    Private Sub Aggiorna_Pulsanti()
        ' Brings the button text and enabled states in line with whether the port is actually
        ' open; it is called after every connect or disconnect attempt.
        If MSComm1.PortOpen Then
            BT_Connetti.Text = "Disconnetti"
            BT_Cancella.Enabled = True
            BT_CancellaTraccia.Enabled = True
            BT_Lettura.Enabled = True
            BT_RichiestaID.Enabled = True
            BT_Scrittura.Enabled = True
        Else
            BT_Connetti.Text = "Connetti"
            BT_Cancella.Enabled = False
            BT_CancellaTraccia.Enabled = False
            BT_Lettura.Enabled = False
            BT_RichiestaID.Enabled = False
            BT_Scrittura.Enabled = False
            ' Closing the port also stops the timeout and any send in progress, so a read in progress
            ' closes its file here instead of on timeout.
            If Variabili.COMANDO = "R" Then Funzioni.Chiudi_File_Stream()
            Variabili.COMANDO = ""
            Timout_OnOff(False)
            Timer_InvioSeriale.Enabled = False
        End If

        StatusBar_Memorie.Text = ""
        StatusBar_Operazione.Text = ""
    End Sub
#End Region

#Region " Timer Invio Seriale Tick "
'Effettua l'invio seriale.
    Private Sub Timer_InvioSeriale_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_InvioSeriale.Tick
        Dim Carattere As String
        If MSComm1.PortOpen Then
            ' Sends the character at STR_SERIALE_NUM and advances, and each character restarts the
            ' timeout. Once the index passes the end, the timer stops and the index returns to 1.
            ' For "R", the first tick sends it and the second tick stops the timer.
            If Variabili.STR_SERIALE_NUM <= Variabili.STR_SERIALE.Length Then
                Carattere = Mid(Variabili.STR_SERIALE, Variabili.STR_SERIALE_NUM, 1)
                MSComm1.Output = Carattere
                Variabili.STR_SERIALE_NUM += 1
                Timout_OnOff(True)
            Else
                Timer_InvioSeriale.Enabled = False
                Variabili.STR_SERIALE_NUM = 1
            End If
        End If
    End Sub
#End Region

#Region " Attiva Pulsanti "
    ''' <summary>
    ''' Toggles the four operation buttons but always leaves BT_RichiestaID enabled, so after a
    ''' failed operation the unit can still be queried again.
    ''' </summary>
    Private Sub Attiva_Pulsanti(ByVal valore As Boolean)
        Const ON_ = True
        Const OFF_ = False
        Select Case valore
            Case OFF_
                BT_Cancella.Enabled = False
                BT_CancellaTraccia.Enabled = False
                BT_Lettura.Enabled = False
                BT_Scrittura.Enabled = False
            Case ON_
                BT_Cancella.Enabled = True
                BT_CancellaTraccia.Enabled = True
                BT_Lettura.Enabled = True
                BT_Scrittura.Enabled = True
        End Select
        BT_RichiestaID.Enabled = True
    End Sub
#End Region

#Region " Attiva pulsanti totale "
    ''' <summary>
    ''' Unlike Attiva_Pulsanti this also toggles BT_RichiestaID; every command start disables all
    ''' five, so no second command can be issued while one runs.
    ''' </summary>
    Private Sub Attiva_Tutti_Pulsanti(ByVal valore As Boolean)
        Const ON_ = True
        Const OFF_ = False
        Select Case valore
            Case OFF_
                BT_RichiestaID.Enabled = False
                BT_Cancella.Enabled = False
                BT_CancellaTraccia.Enabled = False
                BT_Lettura.Enabled = False
                BT_Scrittura.Enabled = False
            Case ON_
                BT_RichiestaID.Enabled = True
                BT_Cancella.Enabled = True
                BT_CancellaTraccia.Enabled = True
                BT_Lettura.Enabled = True
                BT_Scrittura.Enabled = True
        End Select
    End Sub
#End Region

#Region " Timer_Timeout_Tick "
    Private Sub Timer_Timeout_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Timeout.Tick
        Dim Operazione_Riuscita As Boolean
        Dim Ora As String
        Dim Minuti As String
        Dim Secondi As String
        Operazione_Riuscita = False

        ' Builds a zero-padded HH.MM.SS timestamp for the log, e.g. 9:05:03 becomes "09.05.03".
        Ora = CStr(Now.Hour)
        Minuti = CStr(Now.Minute)
        Secondi = CStr(Now.Second)
        If CDbl(Ora) < 10 Then Ora = "0" & Ora
        If CDbl(Minuti) < 10 Then Minuti = "0" & Minuti
        If CDbl(Secondi) < 10 Then Secondi = "0" & Secondi

        Variabili.TIMOUT_RIMANENTE -= 1
        StatusBar_Timout.Text = "Timeout: " & CStr(Variabili.TIMOUT_RIMANENTE) & " secondi"


        ' Timout_OnOff(False) leaves COMANDO intact, so the Select below still sees which
        ' operation timed out.
        If Variabili.TIMOUT_RIMANENTE <= 0 Then
            Timer_Timeout.Enabled = False
            Timer_InvioSeriale.Enabled = False
            Timout_OnOff(False)
            Select Case Variabili.COMANDO
                'Interrogazione
                Case "I"
                    TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": Richiesta Identità ERROR" & vbCrLf)
                ' A read has no end marker: the unit streams bytes and the read ends when they
                ' stop. It is OK only if more than MEMORIE_BYTE characters arrived, e.g. with 2
                ' memories at least 262145, and the file is closed either way.
                Case "R"
                    If Byte_Letti > Variabili.MEMORIE_BYTE Then
                        TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": Lettura OK" & vbCrLf)
                        Operazione_Riuscita = True
                        Byte_Letti = 0
                    Else
                        TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": Lettura ERROR" & vbCrLf)
                        Operazione_Riuscita = False
                    End If
                    Funzioni.Chiudi_File_Stream()
                Case "W"
                    TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": Scrittura ERROR" & vbCrLf)
                    Operazione_Riuscita = False
                Case "E"
                    TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": Cancellazione Totale ERROR" & vbCrLf)
                    Operazione_Riuscita = False
                Case "e"
                    TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": Cancellazione Ultima Traccia ERROR" & vbCrLf)
                    Operazione_Riuscita = False
            End Select
            ' Only a successful read sets Operazione_Riuscita, so any other command, or none,
            ' reaching zero is reported as unit unavailable and leaves only BT_RichiestaID usable.
            If Operazione_Riuscita = False Then
                Attiva_Pulsanti(False)
                StatusBar_Memorie.Text = ""
                StatusBar_Operazione.Text = ""
                MsgBox("Unità remota non disponibile!", MsgBoxStyle.Critical, "Comunicazione...")
            Else
                Attiva_Tutti_Pulsanti(True)
            End If
            ' Clears the command so later received characters are not taken as part of the
            ' finished operation.
            Variabili.COMANDO = ""

        End If

    End Sub
#End Region

#Region "Form Load ..."
    ''' <summary>
    ''' Fills the port list before Inizializza selects its first entry, and stores the program path
    ''' used as the starting folder of the open and save dialogs.
    ''' </summary>
    Private Sub Frm_Menu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Aggiorna_COM()
        Inizializza()
        Variabili.Percorso_SFW = Funzioni.Percorso_Software()
    End Sub
#End Region

#Region "OnComm ..."
    Private Sub MSComm1_OnComm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MSComm1.OnComm

        Dim Letto As String
        ' Only receive events are acted on; send and other events fall through.
        Select Case MSComm1.CommEvent
            Case MSCommLib.OnCommConstants.comEvSend
            Case MSCommLib.OnCommConstants.comEvReceive
                If MSComm1.InBufferCount > 0 Then
                    Letto = CStr(MSComm1.Input)
                    Letto_Buffer += Letto
                    ' Outside a read, characters accumulate into a frame that is handed to
                    ' Controllo_Comando only when character code 170 arrives, and then discarded.
                    ' During a read each character is passed on alone as data, so a 170 inside the
                    ' memory contents ends nothing.
                    If Variabili.COMANDO <> "R" Then
                        If Asc(Letto) = 170 Then
                            If Letto_Buffer.Length >= 1 Then
                                Controllo_Comando(Letto_Buffer)
                                Letto_Buffer = ""
                            End If
                        End If
                    Else
                        Letto_Buffer = Letto
                        If Controllo_Comando(Letto_Buffer) Then Letto_Buffer = ""
                    End If
                End If
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Acts on a received frame, or on a single character during a read, according to
    ''' Variabili.COMANDO. It returns True only for a read, which tells MSComm1_OnComm to clear its
    ''' buffer. The other branches finish their operation, log it, re-enable buttons and stop the
    ''' timeout, and with no command set the frame is ignored.
    ''' </summary>
    Private Function Controllo_Comando(ByVal stringa As String) As Boolean
        Dim Operazione_Riuscita As Boolean

        Dim informazione1 As String
        Dim informazione2 As String
        Operazione_Riuscita = False


        Dim Ora As String
        Dim Minuti As String
        Dim Secondi As String


        Secondi = CStr(Now.Second)
        Ora = CStr(Now.Hour)
        Minuti = CStr(Now.Minute)
        If CDbl(Ora) < 10 Then Ora = "0" & Ora
        If CDbl(Minuti) < 10 Then Minuti = "0" & Minuti
        If CDbl(Secondi) < 10 Then Secondi = "0" & Secondi

        Select Case Variabili.COMANDO

            Case "I"
                ' Positions count back from the end of the frame, so any prefix is tolerated. For
                ' a frame of length L, the two info strings are L-63 to L-45 and L-42 to L-23, and
                ' the memory count is the single digit at L-1, just before the closing 170. On
                ' Error Resume Next skips any failing step, such as a short frame or a non-digit
                ' there, which keeps the previous MEMORIE.
                On Error Resume Next
                informazione1 = Mid(stringa, stringa.Length - 63, 19)
                informazione2 = Mid(stringa, stringa.Length - 42, 20)
                Variabili.MEMORIE = CInt(Mid(stringa, stringa.Length - 1, 1))


                ' Each memory is 128 KB: MEMORIE = 2 gives 2 * 1024 * 128 = 262144 bytes, the
                ' count a read must exceed.
                Variabili.MEMORIE_BYTE = Variabili.MEMORIE * 1024 * 128
                TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": " & informazione1 & " (" & informazione2 & ")" & vbCrLf)
                TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": Rilevate " & CStr(Variabili.MEMORIE) & " memorie;" & vbCrLf)
                StatusBar_Memorie.Text = "Memorie: " & CStr(Variabili.MEMORIE)
                Variabili.COMANDO = ""
                Timout_OnOff(False)
                Attiva_Pulsanti(True)

            ' Each byte of memory data restarts the timeout and is appended to the output file, so
            ' the read lasts until the unit is silent for the full timeout.
            Case "R"
                Byte_Letti += 1
                Operazione_Riuscita = True
                Timout_OnOff(True)
                Scrivi_File(stringa)

            ' The unit's framed reply to "W" triggers sending the whole file here, and the end is
            ' logged only after Leggi_File returns.
            Case "W"
                Leggi_File()
                TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": Scrittura Terminata" & vbCrLf)
                Variabili.COMANDO = ""
                Attiva_Tutti_Pulsanti(True)
                Timout_OnOff(False)

            Case "E"
                TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": Cancellazione Totale OK" & vbCrLf)
                Variabili.COMANDO = ""
                Attiva_Tutti_Pulsanti(True)
                Timout_OnOff(False)

            Case "e"
                TXT_Ricevuto.AppendText(Ora & "." & Minuti & "." & Secondi & ": Cancellazione Ultima Traccia OK" & vbCrLf)
                Variabili.COMANDO = ""
                Attiva_Tutti_Pulsanti(True)
                Timout_OnOff(False)
        End Select
        Return Operazione_Riuscita
    End Function

#Region " Pulsante Connetti Click "
    Private Sub BT_Connetti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Connetti.Click
        If MSComm1.PortOpen Then
            MSComm1.PortOpen = False
            BT_Connetti.Text = "Connetti"
        Else
            ' E.g. speed "9600" gives "9600,N,8,1": no parity, 8 data bits, 1 stop bit; "COM3"
            ' gives port 3 by taking the text from the fourth character.
            MSComm1.Settings = CMB_Velocita.Text & ",N,8,1"
            MSComm1.CommPort = CShort(Mid(ComboCOM.Text, 4))
            ' Errors from opening a missing or busy port are skipped, and the PortOpen check below
            ' reports them.
            On Error Resume Next
            MSComm1.PortOpen = True
            If MSComm1.PortOpen = False Then
                MsgBox("Si prega di selezionare una porta COM valida!", MsgBoxStyle.Exclamation, "Errore COM")
            Else
                Inizializza_COM()
                BT_Connetti.Text = "Disconnetti"
            End If
        End If
        ' Syncs the buttons in both directions, then queries the unit; Interroga_Modulo does
        ' nothing when the port ended up closed, so each successful connect starts with an
        ' identify command.
        Aggiorna_Pulsanti()
        Interroga_Modulo()
    End Sub
#End Region

    Private Sub TXT_Ricevuto_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXT_Ricevuto.TextChanged
        ' Keeps the log bounded by clearing it past 32000 characters; the clear raises TextChanged
        ' again with empty text, so it does not repeat.
        If TXT_Ricevuto.Text.Length > 32000 Then
            TXT_Ricevuto.Text = ""
        End If
    End Sub

   Private Sub BT_PulisciLOG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_PulisciLOG.Click
        TXT_Ricevuto.Text = ""
    End Sub

#Region " BT_RichiestaID_Click "
    Private Sub BT_RichiestaID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_RichiestaID.Click
        ' COMANDO is set before queuing so that the reply is interpreted as an identify reply.
        Variabili.COMANDO = "I"
        Invio_Seriale("I")
        StatusBar_Operazione.Text = "Interrogazione Modulo"
        Attiva_Tutti_Pulsanti(False)
    End Sub
#End Region

#Region " BT_Lettura_Click "
    Private Sub BT_Lettura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Lettura.Click
        ' The destination is chosen first, and cancelling the dialog starts nothing. Zeroing
        ' Byte_Letti makes the count checked at timeout cover only this read.
        ' Funzioni.Apri_File_Stream_Scrittura runs after Invio_Seriale, but that only starts the
        ' timer, so it still runs before "R" goes out on a later tick.
        If Salva_File() Then
            Variabili.COMANDO = "R"
            Byte_Letti = 0
            Invio_Seriale("R")
            Funzioni.Apri_File_Stream_Scrittura()
            StatusBar_Operazione.Text = "Lettura Memoria"
            Attiva_Tutti_Pulsanti(False)
        End If
    End Sub
#End Region

#Region " BT_Scrittura_Click "
    Private Sub BT_Scrittura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Scrittura.Click
        ' The file to send is picked first; its path waits in PERCORSO_MBF until the unit answers
        ' "W" and Leggi_File reads it.
        If Apri_File() Then
            Variabili.COMANDO = "W"
            Invio_Seriale("W")
            StatusBar_Operazione.Text = "Scrittura Memoria"
            Attiva_Tutti_Pulsanti(False)
        End If
    End Sub
#End Region

#Region " BT_Cancella_Click "
    Private Sub BT_Cancella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Cancella.Click

        ' Erases are sent without confirmation; the reply frame logs OK and a timeout logs ERROR.
        Variabili.COMANDO = "E"
        Invio_Seriale("E")
        StatusBar_Operazione.Text = "Cancellazione Memoria"
        Attiva_Tutti_Pulsanti(False)
    End Sub
#End Region

#Region " BT_CancellaTraccia_Click "
    Private Sub BT_CancellaTraccia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_CancellaTraccia.Click
        Variabili.COMANDO = "e"
        Invio_Seriale("e")
        StatusBar_Operazione.Text = "Cancellazione Traccia"
        Attiva_Tutti_Pulsanti(False)
    End Sub
#End Region

#Region "Apri File ... "
    ''' <summary>
    ''' Returns True only when the user confirms an existing .mbf file, storing its path in
    ''' PERCORSO_MBF, the same variable Salva_File sets for reads.
    ''' </summary>
    Private Function Apri_File() As Boolean
        'Carica il file
        OpenFile.InitialDirectory = CStr(Variabili.Percorso_SFW)

        OpenFile.CheckFileExists = True
        OpenFile.CheckPathExists = True
        OpenFile.DefaultExt = "mbf"
        OpenFile.Filter = "Multimedia Binary File (*.mbf)|*.mbf"
        If OpenFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Variabili.PERCORSO_MBF = OpenFile.FileName
            Return True
        Else
            Return False
        End If


    End Function
#End Region

#Region " Salva File "
    ''' <summary>
    ''' Returns True only on OK, putting the chosen path in PERCORSO_MBF for the read that follows.
    ''' </summary>
    Private Function Salva_File() As Boolean
        SaveFile.InitialDirectory = CStr(Variabili.Percorso_SFW)

        SaveFile.CheckPathExists = True
        SaveFile.DefaultExt = "mbf"
        SaveFile.Filter = "Multimedia Binary File (*.mbf)|*.mbf"


        If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Variabili.PERCORSO_MBF = SaveFile.FileName
            Return True
        Else
            Return False
        End If

    End Function
#End Region

#Region " Leggi File "
    Private Sub Leggi_File()
        Dim MyFileStream As FileStream
        Dim i As Integer
        Dim MyStreamReader As StreamReader
        ' Holds 151 characters, more than the 129 read at once.
        Dim leggi(150) As Char
        Dim blocco As String
        Dim caratteri_letti As Integer
        ' Opens the file chosen in Apri_File read-only; closing the reader at the end also closes
        ' this FileStream.
        MyFileStream = New FileStream(Variabili.PERCORSO_MBF, FileMode.Open, FileAccess.Read)
        MyStreamReader = New StreamReader(MyFileStream)
        Variabili.Num_Byte = 0
        ' The file is sent in blocks of up to 129 characters, each written to the port at once; only
        ' the characters read are sent. Refreshing the timeout after each block keeps a long
        ' transfer from being counted as a failure.
        caratteri_letti = MyStreamReader.Read(leggi, 0, 129)
        Do While (caratteri_letti <> 0)
            blocco = ""
            For i = 0 To caratteri_letti - 1
                blocco = blocco & leggi(i)
            Next i
            Invio_Seriale_Immediato(blocco)
            Timout_OnOff(True)
            Funzioni.Delay(0.015)
            caratteri_letti = MyStreamReader.Read(leggi, 0, 129)
        Loop
        MyStreamReader.Close()

    End Sub
#End Region

#Region " Scrivi File "
    ''' <summary>
    ''' Called once per received character during a read; Variabili.txt is the writer that the
    ''' received data goes to.
    ''' </summary>
    Private Sub Scrivi_File(ByVal stringa As String)

        Variabili.txt.Write(stringa)

    End Sub
#End Region

#Region "Timer_ProgressBar_Tick"
    Private Sub Timer_ProgressBar_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_ProgressBar.Tick
        ' Bounces the bar between Minimum and Maximum; the direction flips on the tick that finds
        ' the bar at a limit, so that tick moves nothing. E.g. with 0 to 100 it climbs to 100,
        ' then descends.
        If Variabili.PROGRESS_SENSO = "-"c Then
            If ProgressBar.Value > ProgressBar.Minimum Then
                ProgressBar.Value -= 1
            Else
                Variabili.PROGRESS_SENSO = "+"c
            End If
        Else
            If ProgressBar.Value < ProgressBar.Maximum Then
                ProgressBar.Value += 1
            Else
                Variabili.PROGRESS_SENSO = "-"c
            End If
        End If
    End Sub
#End Region

#Region "Operazione_In_Corso"
    ''' <summary>
    ''' Only stato is used; off resets the bar to 0 and the direction to upward, so the next
    ''' operation starts from the bottom.
    ''' </summary>
    Private Sub Operazione_In_Corso(ByVal stato As Boolean, ByVal messaggio As String)
        If stato = True Then
            Timer_ProgressBar.Enabled = True
        Else
            Timer_ProgressBar.Enabled = False
            ProgressBar.Value = 0
            Variabili.PROGRESS_SENSO = "+"c
        End If
    End Sub
#End Region

#Region "Interroga_Modulo"
    ''' <summary>
    ''' Same as pressing BT_RichiestaID but skipped when the port is closed; called after each
    ''' connect attempt.
    ''' </summary>
    Private Sub Interroga_Modulo()
        If MSComm1.PortOpen Then
            Variabili.COMANDO = "I"
            Invio_Seriale("I")
            StatusBar_Operazione.Text = "Interrogazione Modulo"
            Attiva_Tutti_Pulsanti(False)
        End If
    End Sub
#End Region

End Class
