Module Variabili
    Public STR_SERIALE As String
    Public STR_SERIALE_NUM As Integer = 1
    Public PROGRESS_SENSO As Char = "+"

    Public Num_COM As Integer = 30
    Public SERIALE_RITARDO As Integer = 20 'TEMPO DI ATTESA DOPO INVIO DA SERIALE in millisecondi

    Public TENTATIVI_MAX As Integer = 5
    Public TIMOUT As Integer = 4000 'millisecondi prima di tornare errore!
    Public TIMOUT_RIMANENTE As Integer
    Public TIMOUT_MAX As Integer = 60000
    Public COMANDO As String

    Public MEMORIE As Integer
    Public MEMORIE_BYTE As Integer

    ''' <summary>
    ''' Long, so byte counts past the Integer range do not overflow.
    ''' </summary>
    Public Num_Byte As Long = 0

    Public PERCORSO_MBF As String
    Public Percorso_SFW

    ''' <summary>
    ''' Shared by Apri_File_Stream_Scrittura and Chiudi_File_Stream; Nothing while no file is open.
    ''' </summary>
    Public txt As IO.StreamWriter
    Public fs As IO.FileStream

End Module
