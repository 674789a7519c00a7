Partial Class Frm_Menu
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Timer_InvioSeriale As System.Windows.Forms.Timer
    Friend WithEvents MSComm1 As AxMSCommLib.AxMSComm
    Friend WithEvents Timer_Timeout As System.Windows.Forms.Timer
    Friend WithEvents TXT_Ricevuto As System.Windows.Forms.TextBox
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboCOM As System.Windows.Forms.ComboBox
    Friend WithEvents CMB_Velocita As System.Windows.Forms.ComboBox
    Friend WithEvents BT_Connetti As System.Windows.Forms.Button
    Friend WithEvents BT_RichiestaID As System.Windows.Forms.Button
    Friend WithEvents BT_Lettura As System.Windows.Forms.Button
    Friend WithEvents BT_Scrittura As System.Windows.Forms.Button
    Friend WithEvents BT_Cancella As System.Windows.Forms.Button
    Friend WithEvents BT_CancellaTraccia As System.Windows.Forms.Button
    Friend WithEvents BT_PulisciLOG As System.Windows.Forms.Button
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBar_Timout As System.Windows.Forms.StatusBarPanel
    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer_ProgressBar As System.Windows.Forms.Timer
    Friend WithEvents StatusBar2 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBar_Memorie As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBar_Operazione As System.Windows.Forms.StatusBarPanel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Frm_Menu))
        Me.Timer_InvioSeriale = New System.Windows.Forms.Timer(Me.components)
        Me.MSComm1 = New AxMSCommLib.AxMSComm()
        Me.Timer_Timeout = New System.Windows.Forms.Timer(Me.components)
        Me.TXT_Ricevuto = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboCOM = New System.Windows.Forms.ComboBox()
        Me.CMB_Velocita = New System.Windows.Forms.ComboBox()
        Me.BT_Connetti = New System.Windows.Forms.Button()
        Me.BT_RichiestaID = New System.Windows.Forms.Button()
        Me.BT_Lettura = New System.Windows.Forms.Button()
        Me.BT_Scrittura = New System.Windows.Forms.Button()
        Me.BT_Cancella = New System.Windows.Forms.Button()
        Me.BT_CancellaTraccia = New System.Windows.Forms.Button()
        Me.BT_PulisciLOG = New System.Windows.Forms.Button()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.StatusBar_Timout = New System.Windows.Forms.StatusBarPanel()
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Timer_ProgressBar = New System.Windows.Forms.Timer(Me.components)
        Me.StatusBar2 = New System.Windows.Forms.StatusBar()
        Me.StatusBar_Memorie = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBar_Operazione = New System.Windows.Forms.StatusBarPanel()
        CType(Me.MSComm1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.StatusBar_Timout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBar_Memorie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBar_Operazione, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Timer_InvioSeriale
        '
        '
        'MSComm1
        '
        Me.MSComm1.Enabled = True
        Me.MSComm1.Location = New System.Drawing.Point(24, 64)
        Me.MSComm1.Name = "MSComm1"
        Me.MSComm1.OcxState = CType(resources.GetObject("MSComm1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSComm1.Size = New System.Drawing.Size(38, 38)
        Me.MSComm1.TabIndex = 0
        '
        'Timer_Timeout
        '
        Me.Timer_Timeout.Interval = 1000
        '
        'TXT_Ricevuto
        '
        Me.TXT_Ricevuto.BackColor = System.Drawing.Color.White
        Me.TXT_Ricevuto.Location = New System.Drawing.Point(0, 176)
        Me.TXT_Ricevuto.Multiline = True
        Me.TXT_Ricevuto.Name = "TXT_Ricevuto"
        Me.TXT_Ricevuto.ReadOnly = True
        Me.TXT_Ricevuto.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_Ricevuto.Size = New System.Drawing.Size(272, 136)
        Me.TXT_Ricevuto.TabIndex = 1
        Me.TXT_Ricevuto.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComboCOM)
        Me.GroupBox1.Controls.Add(Me.CMB_Velocita)
        Me.GroupBox1.Controls.Add(Me.BT_Connetti)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(256, 48)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Configurazione seriale"
        '
        'ComboCOM
        '
        Me.ComboCOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCOM.Location = New System.Drawing.Point(8, 16)
        Me.ComboCOM.Name = "ComboCOM"
        Me.ComboCOM.Size = New System.Drawing.Size(72, 21)
        Me.ComboCOM.TabIndex = 1
        '
        'CMB_Velocita
        '
        Me.CMB_Velocita.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMB_Velocita.Items.AddRange(New Object() {"2400", "4800", "9600", "19200", "38400", "57600", "115200"})
        Me.CMB_Velocita.Location = New System.Drawing.Point(88, 16)
        Me.CMB_Velocita.Name = "CMB_Velocita"
        Me.CMB_Velocita.Size = New System.Drawing.Size(72, 21)
        Me.CMB_Velocita.TabIndex = 16
        '
        'BT_Connetti
        '
        Me.BT_Connetti.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BT_Connetti.Location = New System.Drawing.Point(168, 14)
        Me.BT_Connetti.Name = "BT_Connetti"
        Me.BT_Connetti.Size = New System.Drawing.Size(80, 24)
        Me.BT_Connetti.TabIndex = 2
        Me.BT_Connetti.Text = "Connetti"
        '
        'BT_RichiestaID
        '
        Me.BT_RichiestaID.Enabled = False
        Me.BT_RichiestaID.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BT_RichiestaID.Location = New System.Drawing.Point(72, 64)
        Me.BT_RichiestaID.Name = "BT_RichiestaID"
        Me.BT_RichiestaID.Size = New System.Drawing.Size(128, 32)
        Me.BT_RichiestaID.TabIndex = 22
        Me.BT_RichiestaID.Text = "Richiesta ID Modulo"
        '
        'BT_Lettura
        '
        Me.BT_Lettura.Enabled = False
        Me.BT_Lettura.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BT_Lettura.Location = New System.Drawing.Point(8, 104)
        Me.BT_Lettura.Name = "BT_Lettura"
        Me.BT_Lettura.Size = New System.Drawing.Size(128, 32)
        Me.BT_Lettura.TabIndex = 23
        Me.BT_Lettura.Text = "Lettura Memoria"
        '
        'BT_Scrittura
        '
        Me.BT_Scrittura.Enabled = False
        Me.BT_Scrittura.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BT_Scrittura.Location = New System.Drawing.Point(8, 136)
        Me.BT_Scrittura.Name = "BT_Scrittura"
        Me.BT_Scrittura.Size = New System.Drawing.Size(128, 32)
        Me.BT_Scrittura.TabIndex = 24
        Me.BT_Scrittura.Text = "Scrittura Memoria"
        '
        'BT_Cancella
        '
        Me.BT_Cancella.Enabled = False
        Me.BT_Cancella.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BT_Cancella.Location = New System.Drawing.Point(136, 104)
        Me.BT_Cancella.Name = "BT_Cancella"
        Me.BT_Cancella.Size = New System.Drawing.Size(128, 32)
        Me.BT_Cancella.TabIndex = 25
        Me.BT_Cancella.Text = "Cancellazione Memoria"
        '
        'BT_CancellaTraccia
        '
        Me.BT_CancellaTraccia.Enabled = False
        Me.BT_CancellaTraccia.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BT_CancellaTraccia.Location = New System.Drawing.Point(136, 136)
        Me.BT_CancellaTraccia.Name = "BT_CancellaTraccia"
        Me.BT_CancellaTraccia.Size = New System.Drawing.Size(128, 32)
        Me.BT_CancellaTraccia.TabIndex = 26
        Me.BT_CancellaTraccia.Text = "Cancellazione Ultima Taccia"
        '
        'BT_PulisciLOG
        '
        Me.BT_PulisciLOG.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BT_PulisciLOG.Location = New System.Drawing.Point(0, 312)
        Me.BT_PulisciLOG.Name = "BT_PulisciLOG"
        Me.BT_PulisciLOG.Size = New System.Drawing.Size(272, 24)
        Me.BT_PulisciLOG.TabIndex = 27
        Me.BT_PulisciLOG.Text = "Pulisci LOG Eventi"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 366)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBar_Timout})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(272, 16)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 28
        Me.StatusBar1.Text = "StatusBar1"
        '
        'StatusBar_Timout
        '
        Me.StatusBar_Timout.Width = 300
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(0, 336)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(272, 16)
        Me.ProgressBar.TabIndex = 29
        '
        'Timer_ProgressBar
        '
        Me.Timer_ProgressBar.Interval = 45
        '
        'StatusBar2
        '
        Me.StatusBar2.Location = New System.Drawing.Point(0, 350)
        Me.StatusBar2.Name = "StatusBar2"
        Me.StatusBar2.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBar_Memorie, Me.StatusBar_Operazione})
        Me.StatusBar2.ShowPanels = True
        Me.StatusBar2.Size = New System.Drawing.Size(272, 16)
        Me.StatusBar2.SizingGrip = False
        Me.StatusBar2.TabIndex = 31
        Me.StatusBar2.Text = "StatusBar2"
        '
        'StatusBar_Memorie
        '
        Me.StatusBar_Memorie.Width = 140
        '
        'StatusBar_Operazione
        '
        Me.StatusBar_Operazione.Width = 140
        '
        'Frm_Menu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(272, 382)
        Me.Controls.Add(Me.StatusBar2)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.BT_PulisciLOG)
        Me.Controls.Add(Me.BT_CancellaTraccia)
        Me.Controls.Add(Me.BT_Cancella)
        Me.Controls.Add(Me.BT_Scrittura)
        Me.Controls.Add(Me.BT_Lettura)
        Me.Controls.Add(Me.BT_RichiestaID)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TXT_Ricevuto)
        Me.Controls.Add(Me.MSComm1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "Frm_Menu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Audio Transfer"
        CType(Me.MSComm1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.StatusBar_Timout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBar_Memorie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBar_Operazione, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
