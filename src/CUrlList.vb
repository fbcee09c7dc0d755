''' <summary>
''' Elenco di url in un file cifrato della cartella delle macro: un url per riga, cifrato con
''' mnkCertificato.EncryptedKey(myCPin.PIN), la chiave con cui CBelleno.RecryptMacros lo ricifra
''' al cambio del PIN.
''' </summary>
Public MustInherit Class CUrlList

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private m_pathFile As String
    Private m_urls As New List(Of String)
    ' Data di scrittura e lunghezza del file letto: il file si rilegge solo quando cambiano
    Private m_letto As DateTime = DateTime.MinValue
    Private m_lunghezza As Long = -1

    Protected Sub New(ByVal pathFile As String)
        m_pathFile = pathFile
        Try
            ' Il file vuoto viene creato subito: RecryptMacros lo ricifra al cambio del PIN
            ' senza controllare che esista.
            If Not System.IO.File.Exists(m_pathFile) Then
                Cryptography.Utility.EncStringInFile("", m_pathFile, main.mnkCertificato.EncryptedKey(main.myCPin.PIN))
            End If
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        Carica()
    End Sub

    ''' <summary>
    ''' Posizione dell'url nell'elenco (senza distinzione fra maiuscole e minuscole), -1 se non c'è.
    ''' </summary>
    Public Function ThereIsUrl(ByVal url As String) As Integer
        Try
            If url Is Nothing Then Return -1
            ' Chiamata dagli eventi di più istanze di IE
            SyncLock m_urls
                Carica()
                Return m_urls.IndexOf(Normalizza(url))
            End SyncLock
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return -1
        End Try
    End Function

    Private Sub Carica()
        Try
            If Not System.IO.File.Exists(m_pathFile) Then
                m_urls.Clear()
                m_letto = DateTime.MinValue
                m_lunghezza = -1
                Exit Sub
            End If

            Dim info As New System.IO.FileInfo(m_pathFile)
            Dim scritto As DateTime = info.LastWriteTimeUtc
            Dim lunghezza As Long = info.Length
            If scritto = m_letto AndAlso lunghezza = m_lunghezza Then Exit Sub

            Dim testo As String = ""
            If Cryptography.Utility.DecFileInString(testo, m_pathFile, main.mnkCertificato.EncryptedKey(main.myCPin.PIN)).Equals(0) Then
                m_urls.Clear()
                For Each riga As String In testo.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    If riga.Trim <> "" Then m_urls.Add(Normalizza(riga))
                Next
                m_letto = scritto
                m_lunghezza = lunghezza
            Else
                log.Error("Impossibile decifrare " & m_pathFile)
            End If
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Shared Function Normalizza(ByVal url As String) As String
        Return url.Trim.ToLower
    End Function

End Class

''' <summary>
''' Siti dove lo Smart Panel non viene mostrato (Hidelist.dat).
''' </summary>
Public Class CUrlHideList
    Inherits CUrlList

    Public Sub New(ByVal pathFile As String)
        MyBase.New(pathFile)
    End Sub
End Class

''' <summary>
''' Siti i cui form vengono compilati senza chiedere (Forcelist.dat), per dominio.
''' </summary>
Public Class CUrlForceList
    Inherits CUrlList

    Public Sub New(ByVal pathFile As String)
        MyBase.New(pathFile)
    End Sub
End Class
