''' <summary>The jobs of Frm_Menu, through the form and the module stand-in on a socat pair.</summary>
Public Class Frm_MenuTest
    ''' <summary>
    ''' The five job buttons, in the order Abilitati reports them; the assertions compare whole
    ''' strings, so this order must stay as it is.
    ''' </summary>
    Private Const TUTTI As String = "BT_RichiestaID BT_Lettura BT_Scrittura BT_Cancella BT_CancellaTraccia"
    Private Shared ReadOnly Vuota As New String(ChrW(255), 1024 * 129)

    ''' <summary>
    ''' Keeps each name from TUTTI whose button is enabled and joins them with single spaces; gives
    ''' an empty string when none are enabled.
    ''' </summary>
    Private Shared Function Abilitati(b As Banco) As String
        Return String.Join(" ", TUTTI.Split(" "c).Where(Function(n) b.Ctl(Of Button)(n).Enabled))
    End Function

    ''' <summary>
    ''' One block of 129 characters, the block size the Scrittura test works in.
    ''' </summary>
    Private Shared Function Traccia(c As Char) As String
        Return New String(c, 129)
    End Function

    <Fact>
    Public Sub Avvio_RiempieLeListe()
        Using b As New Banco(0, False)
            Dim Porte = b.Ctl(Of ComboBox)("ComboCOM")
            Assert.Equal(Enumerable.Range(1, 30).Select(Function(n) "COM" & n), Porte.Items.Cast(Of String)())
            Assert.Equal("COM1", Porte.Text)
            Assert.Equal("115200", b.Ctl(Of ComboBox)("CMB_Velocita").Text)
            Assert.Equal("", Abilitati(b))
            Assert.True(b.Ctl(Of Button)("BT_Connetti").Enabled AndAlso b.Ctl(Of Button)("BT_PulisciLOG").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PulisciLog_SvuotaIlLog()
        Using b As New Banco(0, False)
            b.Ctl(Of TextBox)("TXT_Ricevuto").Text = "evento"
            b.Clicca("BT_PulisciLOG")
            Assert.Equal("", b.Log())
        End Using
    End Sub

    <Fact>
    Public Sub Connetti_ApreLaPortaEChiedeLIdentita()
        Using b As New Banco(3)
            b.Connetti()
            Assert.Contains(": Modulo di prova 001 (Registratore seriale)" & vbCrLf, b.Log())
            Assert.Contains(": Rilevate 3 memorie;", b.Log())
            Assert.Equal("Memorie: 3", b.Ctl(Of StatusBar)("StatusBar2").Panels(0).Text)
            Assert.Equal("Disconnetti", b.Ctl(Of Button)("BT_Connetti").Text)
            Assert.Equal(TUTTI, Abilitati(b))
        End Using
    End Sub

    <Fact>
    Public Sub Disconnetti_ChiudeLaPorta()
        Using b As New Banco()
            b.Connetti()
            ' The same button now reads "Disconnetti", so a second click closes the port.
            b.Clicca("BT_Connetti")
            Assert.Equal("Connetti", b.Ctl(Of Button)("BT_Connetti").Text)
            Assert.Equal("", Abilitati(b))
        End Using
    End Sub

    <Fact>
    Public Sub Connetti_PortaSenzaLinea_AvvisaENonAbilita()
        Using b As New Banco(0, False)
            ' Index 1 is COM2, which has no link in the working folder, so opening the port fails;
            ' Banco's timer accepts the error dialog.
            b.Ctl(Of ComboBox)("ComboCOM").SelectedIndex = 1
            b.Clicca("BT_Connetti")
            Assert.Equal({"Errore COM: Si prega di selezionare una porta COM valida!"}, b.Dialoghi)
            Assert.Equal("Connetti", b.Ctl(Of Button)("BT_Connetti").Text)
            Assert.Equal("", Abilitati(b))
        End Using
    End Sub

    <Fact>
    Public Sub RichiestaID_ChiedeDiNuovoLIdentita()
        Using b As New Banco()
            b.Connetti()
            ' Clearing first keeps the wait from matching the ID text that Connetti already
            ' logged.
            b.Clicca("BT_PulisciLOG")
            b.Clicca("BT_RichiestaID")
            Assert.True(b.AttendiLog(": Rilevate 1 memorie;"), b.Log())
            Assert.Contains(": Modulo di prova 001 (Registratore seriale)", b.Log())
        End Using
    End Sub

    <Fact>
    Public Sub RichiestaID_ModuloMuto_ErroreAlTimeout()
        ' socat runs, but nobody listens on MODULO, so the ID request times out; afterwards only
        ' BT_RichiestaID stays enabled.
        Using b As New Banco(0)
            b.Clicca("BT_Connetti")
            Assert.True(b.Attendi(Function() b.Dialoghi.Count = 1, 10), b.Log())
            Assert.Contains(": Richiesta Identità ERROR", b.Log())
            Assert.Equal({"Comunicazione...: Unità remota non disponibile!"}, b.Dialoghi)
            Assert.Equal("BT_RichiestaID", Abilitati(b))
        End Using
    End Sub

    <Fact>
    Public Sub Lettura_SalvaTuttaLaMemoria()
        Using b As New Banco()
            b.Connetti()
            Assert.Equal(Vuota, b.Leggi())
        End Using
    End Sub

    <Fact>
    Public Sub Lettura_ModuloFermo_ErroreEFileChiuso()
        Using b As New Banco()
            b.Connetti()
            ' socat still holds the line, so the read request goes out but gets no reply; the
            ' error is the second dialog accepted.
            b.Modulo.Kill()
            Dim File As String = IO.Path.Combine(b.Cartella, "muto.mbf")
            b.Scegli(File, "SaveFile")
            b.Clicca("BT_Lettura")
            Assert.True(b.Attendi(Function() b.Dialoghi.Count = 2, 10), b.Log())
            Assert.Contains(": Lettura ERROR", b.Log())
            Assert.Equal("Comunicazione...: Unità remota non disponibile!", b.Dialoghi(1))
            ' FileShare.None succeeds only if the form has closed its save file after the error;
            ' otherwise this line throws.
            IO.File.Open(File, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Close()
        End Using
    End Sub

    <Fact>
    Public Sub Scrittura_ScriveIlFileComePrimaTraccia()
        ' Every character code from 0 to 255, in two blocks of 129; then a track that ends with a
        ' partial block.
        Dim Contenuto As New String(Enumerable.Range(0, 258).Select(Function(i) ChrW(i Mod 256)).ToArray())
        ' 200 characters: one full block of 129 plus a partial block of 71.
        Dim Parziale As String = Contenuto.Substring(0, 200)
        Using b As New Banco()
            b.Connetti()
            b.Scrivi(Contenuto)
            Assert.Equal(Contenuto & Vuota.Substring(258), b.Leggi())
            b.Scrivi(Parziale)
            ' The second track is stored from the first free byte, 258, so it fills up to 258 +
            ' 200 = 458; blanks follow from there.
            Assert.Equal(Contenuto & Parziale & Vuota.Substring(458), b.Leggi())
        End Using
    End Sub

    <Fact>
    Public Sub Cancellazione_SvuotaLaMemoria()
        Using b As New Banco()
            b.Connetti()
            b.Scrivi(Traccia("a"c))
            b.Clicca("BT_Cancella")
            Assert.True(b.AttendiLog(": Cancellazione Totale OK"), b.Log())
            Assert.Equal(Vuota, b.Leggi())
        End Using
    End Sub

    <Fact>
    Public Sub CancellazioneTraccia_TogliSoloLUltima()
        Using b As New Banco()
            b.Connetti()
            b.Scrivi(Traccia("a"c))
            b.Scrivi(Traccia("b"c))
            b.Clicca("BT_CancellaTraccia")
            Assert.True(b.AttendiLog(": Cancellazione Ultima Traccia OK"), b.Log())
            Assert.Equal(Traccia("a"c) & Vuota.Substring(129), b.Leggi())
        End Using
    End Sub
End Class
