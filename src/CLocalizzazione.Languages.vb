Imports log4net
Imports System.Resources

Partial Public Class CLocalizzazione

#Region "Attributi privati"
    Private Shared m_rm As ResourceManager
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
#End Region

#Region "Metodi pubblici"
    ' Nomi delle lingue e codici dei file languages\Belleno.<codice>.resources, come li accoppia
    ' StartUp.ReadNewFeatures.
    Private Shared ReadOnly m_lingue(,) As String = {{"italian", "it"}, {"espanol", "es"}, {"english", "en"}, _
        {"deutsch", "de"}, {"francais", "fr"}, {"czech", "cz"}, {"slovak", "sz"}}
    Private Const LINGUA_DEFAULT As String = "italian"

    ''' <summary>
    ''' Carica i testi della lingua indicata; una lingua vuota è quella della configurazione. Una
    ''' lingua il cui file manca lascia il posto all'italiano. Con salva = True la lingua caricata
    ''' diventa quella della configurazione, che viene salvata.
    ''' </summary>
    Public Shared Sub LoadLanguage(ByVal lingua As String, ByVal salva As Boolean)
        If lingua Is Nothing OrElse lingua = "" Then
            If main.configMnk Is Nothing Then lingua = LINGUA_DEFAULT Else lingua = main.configMnk.CurrentLanguage
        End If
        If Not GetLanguages().Contains(lingua) Then
            log.Error("File della lingua " & lingua & " non presente: carico " & LINGUA_DEFAULT)
            lingua = LINGUA_DEFAULT
        End If
        CaricaRisorsaLingua(RecuperaCodiceLingua(lingua))
        log.Info("Lingua caricata: " & lingua)
        If salva AndAlso Not main.configMnk Is Nothing AndAlso main.configMnk.CurrentLanguage <> lingua Then
            main.configMnk.CurrentLanguage = lingua
            main.configMnk.SaveCryptoXML()
        End If
    End Sub

    ''' <summary>
    ''' La lingua scelta all'installazione, che frmSetup tiene allineata nel registro; "" se
    ''' l'installazione non ne ha registrata una (vale allora quella della configurazione).
    ''' </summary>
    Public Shared Function LetturaLinguaInstallazione() As String
        Try
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Softomate\hypercheckit")
            If Not key Is Nothing Then
                Dim lingua As Object = key.GetValue("language")
                key.Close()
                If Not lingua Is Nothing Then Return CStr(lingua)
            End If
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Il codice della lingua (italian -> it); una lingua sconosciuta dà quello dell'italiano.
    ''' </summary>
    Public Shared Function RecuperaCodiceLingua(ByVal lingua As String) As String
        For i As Integer = 0 To m_lingue.GetUpperBound(0)
            If m_lingue(i, 0).Equals(lingua) Then Return m_lingue(i, 1)
        Next
        Return m_lingue(0, 1)
    End Function

    ''' <summary>
    ''' I nomi delle lingue il cui file è presente nella cartella languages.
    ''' </summary>
    Public Shared Function GetLanguages() As ArrayList
        Dim lingue As New ArrayList
        For i As Integer = 0 To m_lingue.GetUpperBound(0)
            If System.IO.File.Exists(Application.StartupPath & "\languages\Belleno." & m_lingue(i, 1) & ".resources") Then
                lingue.Add(m_lingue(i, 0))
            End If
        Next
        Return lingue
    End Function
#End Region

#Region "Metodi private"

    ''' <summary>
    ''' Il testo di una chiave che manca nel file della lingua: la chiave stessa.
    ''' </summary>
    Private Shared Function StringaDefault(ByVal stringa As String) As String
        log.Warn("Stringa non presente nel file della lingua: " & stringa)
        Return stringa
    End Function

    Private Shared Function GetString(ByVal stringa As String) As String
        Try
            Dim r As String = m_rm.GetString(stringa)

            ' A missing key returns Nothing rather than throwing.
            If Not (r Is Nothing) Then
                Return r
            Else
                Return StringaDefault(stringa)
            End If
        Catch ex As Exception
            ' Lookup failures, such as a missing resource set, are logged here instead of reaching
            ' the interface.
            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & _
                    "Sorgente eccezione: " & ex.StackTrace)
            Return StringaDefault(stringa)
        End Try
    End Function
#End Region
End Class
