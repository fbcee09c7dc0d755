Imports System.IO
Imports log4net
Imports Belleno.Cryptography
''' <summary>
''' Holds the identity DataSet and its file. Every write encrypts the whole DataSet as XML, using
''' the key from main.mnkCertificato.EncryptedKey for the current PIN.
''' </summary>
Public Class CIdentita
    Private ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private Const FILE_DAT As String = "identita.mdat"
    Private m_pathDat As String
    Private m_ds As DataSet = New DataSet

    ' ************************************************************************
    ' *** OBSOLETE
    ' ************************************************************************
    Public Property PathXML() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
            Return
        End Set
    End Property

    Public Property PathDAT() As String
        Get
            Return Me.m_pathDat
        End Get
        Set(ByVal Value As String)
            Me.m_pathDat = Value
        End Set
    End Property

    Public ReadOnly Property Dati() As DataSet
        Get
            Return m_ds
        End Get
    End Property

    Public Sub New(ByVal path As String)
        ' The path must end with one separator, which is cut off before the file name is added:
        ' "C:\Dati\" gives "C:\Dati\identita.mdat". An empty path throws here.
        path = path.Substring(0, path.Length - 1)
        m_pathDat = path & "\" & FILE_DAT
    End Sub

    Public Function LeggiDati() As Boolean
        Try
            Dim xmlDAT As String = ""
            Dim ris As Integer

            ' When the file is missing, an older one beside it is migrated. Dropping the last four
            ' characters and adding "dat" turns identita.mdat into identita.dat. That file is
            ' decrypted to identita.dec, encrypted again into identita.mdat, and then both old
            ' files are deleted.
            If File.Exists(Me.m_pathDat) Then
                '************************************************************************
                '*** dati disponibili come file DAT => devo decriparli e utilizzarli
                '************************************************************************
                ris = Utility.DecFileInString(xmlDAT, Me.m_pathDat, main.mnkCertificato.EncryptedKey(main.myCPin.PIN))
                m_ds.ReadXml(New StringReader(xmlDAT))

                Return True
            Else
                '************************************************************************************
                '*** Verifico se esiste il file nella posizione precedente (immediatamente adiacente)
                ' e, in caso affermativo, lo converto sia come nome che come criptografia
                '************************************************************************************
                If File.Exists(m_pathDat.Substring(0, m_pathDat.Length - 4) & "dat") Then
                    '*** decripto il file DAT e lo converto come nome
                    ris = mySecurity.DecFile(main.mnkCertificato(""), m_pathDat.Substring(0, m_pathDat.Length - 4) & "dat", m_pathDat.Substring(0, m_pathDat.Length - 4) & "dec", Crypter.CryptAlgorithms.Rijndael)
                    '*** leggo il file DEC
                    If ris = 0 Then ris = Belleno.IO.File.FileToString(xmlDAT, m_pathDat.Substring(0, m_pathDat.Length - 4) & "dec")
                    '*** lo ricripto come file nuovo
                    If ris = 0 Then ris = Utility.EncStringInFile(xmlDAT, m_pathDat, main.mnkCertificato.EncryptedKey(main.myCPin.PIN))
                    ' A step that fails keeps identita.dat and returns False.
                    If ris <> 0 Then Return False
                    '*** cancello i vecchi file
                    File.Delete(m_pathDat.Substring(0, m_pathDat.Length - 4) & "dat")
                    ' If any earlier step throws, the catch returns False and identita.dat and
                    ' identita.dec stay on disk.
                    File.Delete(m_pathDat.Substring(0, m_pathDat.Length - 4) & "dec")

                    m_ds.ReadXml(New StringReader(xmlDAT))

                    Return True
                End If
            End If
            '************************************************************************************
            '*** Non esiste il file DAT => deve essere creato
            '************************************************************************************
            Return False
        Catch e As Exception
            ' Every failure returns the same False as a missing file.
            log.Error("#1# Catturata Eccezione: " & e.Message & vbCrLf & "Sorgente eccezione: " & e.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' nomiTabelle and dimensioniTabelle are parallel lists. Table i gets dimensioniTabelle(i)
    ''' columns and one row of empty strings. A table name already in m_ds throws, and Nothing is
    ''' returned without writing the file. Otherwise the file is overwritten.
    ''' </summary>
    Public Function CreateFileXml(ByVal nomiTabelle As ArrayList, ByVal dimensioniTabelle As ArrayList) As DataSet
        Try
            Dim dr As DataRow
            Dim xmlDAT As String
            Dim i As Integer
            Dim j As Integer

            '***************************************************************
            '*** Si crea un file DataSet con le tabelle necessarie
            '***************************************************************
            For i = 0 To nomiTabelle.Count - 1
                '*** Crea la tabella i-esima
                m_ds.Tables.Add(nomiTabelle(i))

                '*** Inserisce una riga nella tabella appena creata
                dr = m_ds.Tables.Item(nomiTabelle(i)).NewRow

                '*** crea le colonne nella tabella creata in precedenza
                For j = 0 To dimensioniTabelle(i) - 1
                    ' Columns get default names Column1, Column2 and so on, so fields are read by
                    ' position.
                    m_ds.Tables.Item(nomiTabelle(i)).columns.add()
                    dr(j) = ""
                Next

                '*** Inserisce una riga (completamente vuota) nella tabella
                m_ds.Tables.Item(nomiTabelle(i)).rows.add(dr)
            Next

            '********************************************************
            '*** Ora il dataset è pronto => modifico il file
            '********************************************************
            xmlDAT = m_ds.GetXml()

            '*** crypta il file XML in DAT
            Utility.EncStringInFile(xmlDAT, Me.m_pathDat, main.mnkCertificato.EncryptedKey(main.myCPin.PIN))

            Return m_ds
        Catch e As Exception
            log.Error("#2# Catturata Eccezione: " & e.Message & vbCrLf & "Sorgente eccezione: " & e.StackTrace)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only row 0 of NomeTabella is compared. When any field differs, cambiati becomes True and the
    ''' whole nuovoDataset, every table included, replaces the file.
    ''' </summary>
    Public Sub ScriviDati(ByVal NomeTabella As String, ByVal nuovoDataset As DataSet)
        Try
            Dim i As Integer
            Dim cambiati As Boolean = False
            Dim ds As DataSet
            Dim xml As String = "" '== File Xml in uscita e ingresso
            Dim ris As Integer

            ds = New DataSet
            ris = Utility.DecFileInString(xml, Me.m_pathDat, main.mnkCertificato.EncryptedKey(main.myCPin.PIN))
            ds.ReadXml(New StringReader(xml))

            '**********************************************************
            '*** Confronta i campi per vedere se sono cambiati o no ***
            '**********************************************************
            For i = 0 To nuovoDataset.Tables(NomeTabella).Columns.Count - 1
                ' A stored table with fewer columns or no row throws here, and the file stays as
                ' it was.
                If ds.Tables(NomeTabella).Rows(0).Item(i) <> nuovoDataset.Tables(NomeTabella).Rows(0).Item(i) Then
                    cambiati = True
                End If
            Next

            '**********************************************************
            '*** Se sono uguali non fa nulla ***
            '**********************************************************
            If cambiati = True Then
                xml = nuovoDataset.GetXml()
                Utility.EncStringInFile(xml, Me.m_pathDat, main.mnkCertificato.EncryptedKey(main.myCPin.PIN))
            End If
        Catch e As Exception
            log.Error("#3# Catturata Eccezione: " & e.Message & vbCrLf & "Sorgente eccezione: " & e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' AcceptChanges commits every pending change in dati, not just this removal, before the whole
    ''' DataSet is written.
    ''' </summary>
    Public Sub EliminaDati(ByRef dati As DataSet, ByVal tabella As String, ByVal index As Integer)
        Try
            Dim xml As String
            Dim ris As Integer

            dati.Tables(tabella).Rows.RemoveAt(index)
            dati.AcceptChanges()

            xml = dati.GetXml()
            ris = Utility.EncStringInFile(xml, Me.m_pathDat, main.mnkCertificato.EncryptedKey(main.myCPin.PIN))
        Catch e As Exception
            log.Error("#4# Catturata Eccezione: " & e.Message & vbCrLf & "Sorgente eccezione: " & e.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' With bPresent the row at index is replaced; otherwise later rows shift down. dr must come
    ''' from this table, because a row from another table makes InsertAt throw and nothing is
    ''' written.
    ''' </summary>
    Public Sub InserisciDati(ByRef dati As DataSet, ByVal tabella As String, ByVal dr As DataRow, ByVal index As Integer, Optional ByVal bPresent As Boolean = False)
        Try
            Dim xml As String
            Dim ris As Integer

            If bPresent Then dati.Tables(tabella).Rows.RemoveAt(index)
            dati.Tables(tabella).Rows.InsertAt(dr, index)
            dati.Tables(tabella).AcceptChanges()

            xml = dati.GetXml()
            ris = Utility.EncStringInFile(xml, Me.m_pathDat, main.mnkCertificato.EncryptedKey(main.myCPin.PIN))
        Catch e As Exception
            log.Error("#5# Catturata Eccezione: " & e.Message & vbCrLf & "Sorgente eccezione: " & e.StackTrace)
        End Try
    End Sub
End Class
