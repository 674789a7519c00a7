' Stand-in for the MSComm ActiveX control (Windows COM, not to be had here): only what Frm_Menu
' calls. Port N is the tty at the path "COM" & N in the working folder (on Linux a link to a real
' port, or to one end of a socat pair). Bytes travel as Latin-1 characters, one byte each.

Namespace MSCommLib
    Public Enum HandshakeConstants
        comNone = 0
    End Enum

    Public Enum OnCommConstants
        comEvSend = 1
        comEvReceive = 2
    End Enum
End Namespace

Namespace AxMSCommLib
    Public Class AxMSComm
        Inherits Control
        Implements ComponentModel.ISupportInitialize

        Private Shared ReadOnly Latin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)
        ' Two streams: a single Mono FileStream used both ways sends back bytes that it had read.
        Private Lettura As IO.FileStream
        Private Scrittura As IO.FileStream
        Private ReadOnly Ricevuti As New Collections.Generic.Queue(Of Char)
        Private WithEvents Sondaggio As New Timer With {.Interval = 10}

        Public Event OnComm As EventHandler

        Public Property OcxState As AxHost.State
        Public Property CommPort As Short = 1
        Public Property Settings As String = "9600,N,8,1"
        Public Property RThreshold As Short
        Public Property InputLen As Short
        ' Kept only: a pty has no handshake lines.
        Public Property Handshaking As MSCommLib.HandshakeConstants
        Public Property CommEvent As Short

        Public Property PortOpen As Boolean
            Get
                Return Lettura IsNot Nothing
            End Get
            Set(value As Boolean)
                If value = PortOpen Then Return
                If value Then
                    ' Error 380 of the control: invalid property value.
                    If Not System.Text.RegularExpressions.Regex.IsMatch(Settings, "^\d+,[NOEMS],[4-8],(1|1\.5|2)$") Then
                        Throw New ArgumentException("Invalid property value: Settings = " & Settings)
                    End If
                    Dim Percorso As String = "COM" & CommPort
                    Scrittura = New IO.FileStream(Percorso, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite)
                    Lettura = New IO.FileStream(Percorso, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    Sondaggio.Start()
                Else
                    Sondaggio.Stop()
                    Lettura.Close() : Scrittura.Close()
                    Lettura = Nothing : Scrittura = Nothing
                    Ricevuti.Clear()
                End If
            End Set
        End Property

        Public WriteOnly Property Output As String
            Set(value As String)
                If Not PortOpen Then Throw New InvalidOperationException("Port not open")
                Dim Dati As Byte() = Latin1.GetBytes(value)
                Scrittura.Write(Dati, 0, Dati.Length)
                Scrittura.Flush()
            End Set
        End Property

        Public ReadOnly Property InBufferCount As Integer
            Get
                Return Ricevuti.Count
            End Get
        End Property

        ''' <summary>
        ''' Takes InputLen characters from the front of the input buffer, all of them when InputLen is 0.
        ''' </summary>
        Public ReadOnly Property Input As String
            Get
                Dim Quanti As Integer = If(InputLen = 0, Ricevuti.Count, Math.Min(CInt(InputLen), Ricevuti.Count))
                Dim Letti(Quanti - 1) As Char
                For i As Integer = 0 To Quanti - 1
                    Letti(i) = Ricevuti.Dequeue()
                Next
                Return New String(Letti)
            End Get
        End Property

        Private Sub Sondaggio_Tick(sender As Object, e As EventArgs) Handles Sondaggio.Tick
            Dim Blocco(4095) As Byte
            Dim Letti As Integer
            Do While PortOpen
                Letti = Lettura.Read(Blocco, 0, Blocco.Length)
                If Letti = 0 Then Exit Do
                For Each c As Char In Latin1.GetChars(Blocco, 0, Letti)
                    Ricevuti.Enqueue(c)
                Next
            Loop
            ' Raised again for as long as the handler takes characters and enough remain.
            Dim Prima As Integer
            Do While RThreshold > 0 AndAlso Ricevuti.Count >= RThreshold
                Prima = Ricevuti.Count
                CommEvent = MSCommLib.OnCommConstants.comEvReceive
                RaiseEvent OnComm(Me, EventArgs.Empty)
                If Ricevuti.Count >= Prima Then Exit Do
            Loop
        End Sub

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then PortOpen = False
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
