' Manages the certificates, Windows logon integration and stored Windows credentials that this
' application ties to a PIN. Certificates live in a certs folder under the startup path. Each file
' is encrypted with a key made from the startup drive's serial number plus the current PIN, and
' .ocert files also have their import passwords in an encrypted XML index, certs.mdat.
' SalvaNuovoPFX and InstallaCertificato write those files, GetCertificates decrypts and imports
' them, RecryptCerts re-keys them when the PIN changes, and RiCrittografaVecchiCertificati
' converts older .cert, .mmnk and .dat files to the current formats. The remaining regions pick
' GINA or credential-provider logon by Windows version and read or write a user,password,DOMAIN
' record through the PIN.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Imports Microsoft.Win32
Imports log4net

Imports Belleno.Security
Imports Belleno.Cryptography
Imports System.Xml
Imports Belleno.BellenoUtility
Imports System.Security.Principal


''' <summary>
''' All members are Shared and the class keeps no state but the logger. Every certificate method
''' builds its key from main.myCPin.PIN at call time, except RecryptCerts, which is given the old
''' and new PINs.
''' </summary>
Public Class CMobile
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Import password passed for every .mcert file and for certificates imported by
    ''' InstallaCertificato; .ocert files get theirs from certs.mdat instead.
    ''' </summary>
    Private Const PWD_STANDARD_CERTIFICATO As String = "12345678"

#Region "Gestione Certificati"

    ''' <summary>
    ''' Selects the direction in OldCryptoString; the values 0 and 1 match that function's
    ''' documented mode parameter.
    ''' </summary>
    Private Enum CRITTO_MODE
        CRITTOGRAFARE = 0
        DECRITTOGRAFARE = 1
    End Enum

    ''' <summary>
    ''' Imports the certificate files in the certs folder through Certificates.InvioCertificatoDLL,
    ''' choosing from the extension how to obtain the bytes and the password. Import results are
    ''' logged and shown in a message box. An exception ends the whole loop, so files after the
    ''' failing one are not imported.
    ''' </summary>
    Public Shared Sub GetCertificates()
        Try
            ' With no folder there is nothing to import, and the method returns silently.
            Dim m_strCert As String = Application.StartupPath + "\certs"
            If Directory.Exists(m_strCert) Then
                Dim esitoImport As Int32
                Dim byteCert() As Byte
                ' Application.StartupPath(0) is the first character of the path, the drive letter,
                ' so "C:\App" reads drive C. The key is that serial as digits followed by the PIN:
                ' serial 305419896 and PIN 1234 give "3054198961234". A drive that is not ready
                ' yields -1, so the key then starts with "-1".
                Dim dll_seriale As Long = GetDriveSerialNumber(Application.StartupPath(0))
                Dim m_Pwd As String = dll_seriale.ToString() + main.myCPin.PIN
                Dim d_Cert As New DirectoryInfo(m_strCert)
                Dim fileCert As FileInfo
                Dim risp As Integer
                ' GetFiles is a snapshot taken once; certs.mdat matches none of the cases and is
                ' skipped here.
                For Each fileCert In d_Cert.GetFiles()
                    Select Case fileCert.Extension.ToLower
                        Case ".mcert"
                            log.Info("Trovato file certificato: " & fileCert.Name)
                            byteCert = Nothing
                            ' byteCert is cleared and handed to DecFileInByte with the file path
                            ' and the drive/PIN key; whatever array it holds afterwards is what
                            ' gets imported.
                            risp = Utility.DecFileInByte(byteCert, fileCert.FullName, m_Pwd)
                            esitoImport = Certificates.InvioCertificatoDLL(byteCert, PWD_STANDARD_CERTIFICATO.ToCharArray())
                        Case ".ocert"
                            byteCert = Nothing
                            risp = Utility.DecFileInByte(byteCert, fileCert.FullName, m_Pwd)

                            Dim certsDocument As New XmlDocument()
                            ' The index is decrypted into certsDocument.InnerXml. The document
                            ' holds the XML only if that argument is ByRef, since VB then writes
                            ' the result back into the property. The index is reloaded for each
                            ' .ocert file.
                            risp = Utility.DecFileInString(certsDocument.InnerXml, Application.StartupPath + "\certs\certs.mdat", m_Pwd)
                            ' FirstChild is taken as the Certs root written by SalvaNuovoPFX, so
                            ' the index must not start with an XML declaration or comment.
                            Dim xEl As XmlElement = certsDocument.FirstChild
                            Dim xNodeList As XmlNodeList = xEl.GetElementsByTagName("Cert")
                            Dim i As Int32 = 0
                            Dim bFound As Boolean = False
                            Dim m_PwdCert As String = ""
                            ' Linear search that stops at the first Cert whose first attribute
                            ' equals the file name exactly, case included. When SalvaNuovoPFX has
                            ' added the same name twice, the older password wins; with no match
                            ' the password stays empty.
                            While i < xNodeList.Count AndAlso Not bFound
                                If xNodeList(i).Attributes(0).InnerText.Equals(fileCert.Name) Then
                                    m_PwdCert = xNodeList(i).InnerText
                                    bFound = True
                                End If
                                i += 1
                            End While
                            certsDocument = Nothing
                            xEl = Nothing
                            xNodeList = Nothing

                            esitoImport = Certificates.InvioCertificatoDLL(byteCert, m_PwdCert.ToCharArray())
                        Case ".eutron"
                            ' Read as plain bytes with no drive/PIN decryption and imported with a
                            ' fixed password.
                            Dim m_Byte() As Byte = Belleno.IO.File.FileToByte(fileCert.FullName)
                            Dim m_PwdCert As String = "eutron"
                            esitoImport = Certificates.InvioCertificatoDLL(m_Byte, m_PwdCert.ToCharArray())
                    End Select

                    ' -9, -8 to -6, -5, -4 and -1 are reported to both the log and the user, and 1
                    ' is logged as success; any other value passes silently.
                    Select Case esitoImport
                        Case -9
                            log.Error("Importa certificato - Eccezione non gestita.")
                            MsgBox("Importa certificato - Eccezione non gestita.")

                        Case -8, -7, -6
                            log.Error("Importa certificato - Errore nell'apertura dello storage dei certificati.")
                            MsgBox("Importa certificato - Errore nell'apertura dello storage dei certificati.")

                        Case -5
                            log.Error("Importa certificato - Password del certificato errata.")
                            MsgBox("Importa certificato - Password del certificato errata.")

                        Case -4
                            log.Error("Importa certificato - Certificato non valido.")
                            MsgBox("Importa certificato - Certificato non valido.")

                        Case -1
                            log.Error("Importa certificato - Eccezione catturata.")
                            MsgBox("Importa certificato - Eccezione catturata.")

                        Case 1
                            log.Info("Certificato caricato con successo.")
                            'Certificate imported correctly
                    End Select
                Next fileCert
            End If
        Catch ex As Exception
            ' Logged only; the caller gets no sign that some certificates were not imported.
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Stores an incoming certificate as path\nomeFile, encrypted under drive serial plus PIN, then
    ''' imports the raw bytes with the standard password. The import runs only when the write
    ''' reports Common.VB_NO_ERROR. The result is True whenever no exception occurs, even if the
    ''' write or import failed. After an exception it is False, because the function then ends
    ''' without Return.
    ''' </summary>
    Public Shared Function InstallaCertificato(ByVal certificato As Byte(), ByVal nomeFile As String) As Boolean
        Dim path As String = Application.StartupPath + "\certs\"
        Dim pwd As String = GetDriveSerialNumber(Application.StartupPath(0)).ToString() + main.myCPin.PIN
        Try
            Dim esitoImport As Int32

            If Not Directory.Exists(path) Then
                Directory.CreateDirectory(path)
            End If

            If Utility.EncByteInFile(certificato, path & nomeFile, pwd).Equals(Common.VB_NO_ERROR) Then
                ' The in-memory bytes are imported, not the file just written; if nomeFile ends in
                ' .mcert, a later GetCertificates run imports it again from disk.
                esitoImport = Certificates.InvioCertificatoDLL(certificato, PWD_STANDARD_CERTIFICATO.ToCharArray())

                ' Same code mapping as GetCertificates, but shown to the user with the localized
                ' messages from main.
                Select Case esitoImport
                    Case -9
                        log.Error("Importa certificato - Eccezione non gestita.")
                        MsgBox(main.msg_Mobile_NotManagedException)

                    Case -8, -7, -6
                        log.Error("Importa certificato - Errore nell'apertura dello storage dei certificati.")
                        MsgBox(main.msg_Mobile_ErrorOpenStorage)

                    Case -5
                        log.Error("Importa certificato - Password del certificato errata: " + nomeFile)
                        MsgBox(main.msg_Mobile_ErrorPwd)

                    Case -4
                        log.Error("Importa certificato - Certificato non valido.")
                        MsgBox(main.msg_Mobile_ErrorCertificate)

                    Case -1
                        log.Error("Importa certificato - Eccezione catturata.")
                        MsgBox(main.msg_Mobile_Exception)

                    Case 1
                        log.Info("Certificato caricato con successo.")
                        'Certificate imported correctly
                End Select
            End If
            Return True
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Adds a PFX as an .ocert file plus an entry in certs.mdat holding its password, so that
    ''' GetCertificates can import it later; it imports nothing itself. The index is read, one Cert
    ''' appended and the whole index re-encrypted, always under drive serial plus the current PIN.
    ''' Failures are logged and swallowed.
    ''' </summary>
    Public Shared Sub SalvaNuovoPFX(ByVal byteCert As Byte(), ByVal nomePFX As String, ByVal pwd As String)
        Dim path As String = Application.StartupPath + "\certs\"
        Dim m_Pwd As String = GetDriveSerialNumber(Application.StartupPath(0)).ToString() + main.myCPin.PIN

        Try
            Dim nodoCert As XmlElement
            Dim nodoCerts As XmlElement
            Dim certsDocument As XmlDocument
            ' Keeps the text after the last backslash or slash, so "C:\x\firma.pfx" and the file
            ' dialog's "/home/x/firma.pfx" give "firma.pfx". With neither, the whole name is kept.
            nomePFX = nomePFX.Substring(nomePFX.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
            ' Swaps the last extension for .ocert: "firma.pfx" becomes "firma.ocert" and "a.b.pfx"
            ' becomes "a.b.ocert". For a name with no dot, LastIndexOf returns -1 and Substring
            ' throws, so the handler logs it before anything is written.
            Dim nomeOcert As String = nomePFX.Substring(0, nomePFX.LastIndexOf(".")) + ".ocert"

            ' The folder is made by InstallaCertificato at activation; a PFX imported without one
            ' makes it here.
            If Not Directory.Exists(path) Then Directory.CreateDirectory(path)

            ' The certificate file is written first, under the same name that the index entry
            ' below points to.
            Dim m = Utility.EncByteInFile(byteCert, path & nomeOcert, m_Pwd)

            certsDocument = New XmlDocument()

            ' An existing index is decrypted and extended; otherwise a fresh document with a Certs
            ' root is built, matching the structure GetCertificates searches.
            If File.Exists(path & "certs.mdat") Then
                m = Utility.DecFileInString(certsDocument.InnerXml, path & "certs.mdat", m_Pwd)
                nodoCerts = certsDocument.FirstChild
            Else
                nodoCerts = certsDocument.CreateElement("Certs")
                ' AppendChild returns the node it added, so nodoCerts still refers to the root,
                ' now attached to the document.
                nodoCerts = certsDocument.AppendChild(nodoCerts)
            End If

            ' OwnerDocument is certsDocument in both branches. Each call appends a new entry, even
            ' when one for nomeOcert already exists.
            nodoCert = nodoCerts.OwnerDocument.CreateElement("Cert")
            nodoCert.SetAttribute("File", nomeOcert)
            ' The password is the element's text; only the index file as a whole is encrypted.
            nodoCert.InnerText = pwd

            nodoCerts.AppendChild(nodoCert)

            ' Rewrites the whole index, so the new entry and all earlier ones share the current
            ' key.
            m = Utility.EncStringInFile(certsDocument.InnerXml, path & "certs.mdat", m_Pwd)

        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Re-keys every .mcert and .ocert file, and certs.mdat when any .ocert exists, from drive
    ''' serial plus oldPin to drive serial plus newPin. Each file is fully decrypted with the old
    ''' key before it is written again with the new one. Afterwards the other certificate methods
    ''' can read these files only while main.myCPin.PIN equals newPin, since they build their key
    ''' from it.
    ''' </summary>
    Public Shared Sub RecryptCerts(ByVal oldPin As String, ByVal newPin As String)
        Dim path As String = Application.StartupPath + "\certs\"
        Dim dll_seriale As Long = GetDriveSerialNumber(Application.StartupPath(0))
        Try
            If Directory.Exists(path) Then
                Dim d_Cert As New DirectoryInfo(path)
                Dim fileCert As FileInfo
                Dim certsExist As Boolean = False
                Dim k As Integer

                For Each fileCert In d_Cert.GetFiles()
                    If fileCert.Extension.ToLower.Equals(".mcert") OrElse fileCert.Extension.ToLower.Equals(".ocert") Then
                        'prima di tutto decrypta il contenuto dei certificati con il vecchio pin
                        Dim byteCert() As Byte = Nothing
                        ' Decrypts with the old key into memory first; the same FullName is then
                        ' written with the new key.
                        k = Utility.DecFileInByte(byteCert, fileCert.FullName, dll_seriale.ToString() & oldPin)

                        File.Delete(fileCert.Name)

                        k = Utility.EncByteInFile(byteCert, fileCert.FullName, dll_seriale.ToString() & newPin)
                        byteCert = Nothing
                        ' Only .ocert files have entries in certs.mdat, so the index is re-keyed
                        ' only when at least one was seen.
                        If Not certsExist AndAlso fileCert.Extension.ToLower().Equals(".ocert") Then
                            certsExist = True
                        End If
                    End If
                Next fileCert


                'All certificates reencrypted; done
                If certsExist Then
                    ' The index is handled as opaque text here: decrypted with the old key and
                    ' written back unchanged under the new key.
                    Dim dati As String = ""
                    k = Utility.DecFileInString(dati, path & "certs.mdat", dll_seriale.ToString() & oldPin)
                    File.Delete(path & "certs.mdat")

                    k = Utility.EncStringInFile(dati, path & "certs.mdat", dll_seriale.ToString() & newPin)
                End If

            End If

        Catch ex As Exception
            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Verifica se sono presenti certificati crittografati dalla vecchia build.
    ''' Nel caso ricrittografa i certificati e rende persistente la modifica.
    ''' </summary>
    Public Shared Function RiCrittografaVecchiCertificati() As Boolean
        ' Works in three passes over one snapshot of the folder. First certs.dat is read into a
        ' list of key/password lines. Then each .cert and .mmnk file is decrypted with
        ' DecrittografaCertificatoVecchio and rewritten as .mcert or .ocert. Finally the first
        ' .dat file found is rebuilt as an encrypted .mdat index. Returns False only when an
        ' exception escapes; a missing or empty folder gives True.
        Try
            Dim certsDirPath As String = Application.StartupPath & "\certs\"
            If Directory.Exists(certsDirPath) Then
                Dim certsDir As New DirectoryInfo(certsDirPath)
                Dim filesArray() As FileInfo = certsDir.GetFiles()
                ' An empty folder skips all work, including the certs.dat step, since that file
                ' would be in the same folder.
                If filesArray.Length > 0 Then
                    'Certificati presenti
                    Dim datiCerts As New ArrayList
                    If File.Exists(Application.StartupPath & "\certs\certs.dat") Then
                        Dim datiFile As New FileStream(Application.StartupPath & "\certs\certs.dat", FileMode.Open)
                        Dim reader As New StreamReader(datiFile, System.Text.Encoding.Unicode)
                        Dim currentLine As String = ""

                        ' Later code reads datiCerts in pairs, entry 2n a file key and 2n+1 its
                        ' password. Blank lines are dropped, and the check before Add also skips
                        ' the initial empty currentLine.
                        Do
                            If Not currentLine = "" Then
                                datiCerts.Add(currentLine)
                            End If
                            currentLine = reader.ReadLine
                        Loop Until currentLine Is Nothing
                        reader.Close()
                        reader = Nothing
                        datiFile.Close()
                        datiFile = Nothing
                    End If

                    Dim dll_seriale As Long = GetDriveSerialNumber(Application.StartupPath(0))
                    ' Same drive serial plus PIN key as the rest of the class, used both to
                    ' decrypt the old files and to encrypt the new ones.
                    Dim strKey As String = dll_seriale.ToString & main.myCPin.PIN

                    For Each singleCert As FileInfo In filesArray
                        If singleCert.Extension.ToLower().Equals(".cert") Then
                            Dim byteCert() As Byte
                            byteCert = DecrittografaCertificatoVecchio(singleCert.FullName, strKey)
                            If Not byteCert Is Nothing Then 'Certificato decrittografato correttamente
                                ' Dropping the last four characters keeps the dot: "ab.cert" gives
                                ' "ab.", then "ab.mcert".
                                Dim tempStr As String = singleCert.FullName.Substring(0, singleCert.FullName.Length - 4) & "mcert"

                                Utility.EncByteInFile(byteCert, tempStr, strKey)

                                ' The old file is deleted only after a successful decrypt; one
                                ' that fails stays as .cert and is tried again on the next run.
                                File.Delete(singleCert.FullName)
                            End If


                        ElseIf singleCert.Extension.ToLower().Equals(".mmnk") Then
                            Dim byteCert() As Byte
                            byteCert = DecrittografaCertificatoVecchio(singleCert.FullName, strKey)
                            If Not byteCert Is Nothing Then 'Certificato decrittografato correttamente
                                ' Same trimming as above: "ab.mmnk" becomes "ab.ocert".
                                Dim tempStr As String = singleCert.FullName.Substring(0, singleCert.FullName.Length - 4) & "ocert"

                                Utility.EncByteInFile(byteCert, tempStr, strKey)

                                File.Delete(singleCert.FullName)

                                ' Old entries key files by the MD5 string of the lower-cased name.
                                ' The matching key is replaced by the new .ocert name, so the
                                ' rebuilt index matches the File attribute GetCertificates
                                ' compares. Stepping by 2 visits keys only: with 4 entries, i
                                ' takes 0 and 2.
                                Dim i As Integer = 0
                                While (i < datiCerts.Count - 1)
                                    If datiCerts(i).Equals(MD5.HashString(singleCert.Name.ToLower, False)) Then
                                        datiCerts.RemoveAt(i)
                                        datiCerts.Insert(i, singleCert.Name.Substring(0, singleCert.Name.Length - 4) & "ocert")
                                    End If
                                    i += 2
                                End While
                            End If
                        End If
                    Next

                    ' filesArray was taken before the loops, so only a .dat that existed at the
                    ' start is converted, and only the first one found.
                    Dim count As Integer = 0
                    Dim datConvertito As Boolean = False
                    'Rende persistente la modifica dei dati relativi ai vecchi certificati *.cert
                    While count < filesArray.Length AndAlso Not datConvertito
                        If filesArray(count).Extension.ToLower.Equals(".dat") Then

                            Dim doc As New XmlDocument()
                            Dim root As XmlElement = doc.CreateElement("Certs")
                            doc.AppendChild(root)
                            'Ricostruisco il file
                            For i As Integer = 1 To datiCerts.Count - 1 Step 2
                                Dim temp As String = datiCerts.Item(i)
                                Dim val As Integer

                                'Decripto le pwd Vecchio Metodo
                                val = OldCryptoString(temp, main.myCPin.PIN, CRITTO_MODE.DECRITTOGRAFARE)

                                Dim el As XmlElement = root.OwnerDocument.CreateElement("Cert")
                                el.SetAttribute("File", datiCerts.Item(i - 1))
                                el.InnerText = temp
                                root.AppendChild(el)
                            Next

                            datiCerts = Nothing

                            ' Removing the last three characters keeps the dot: "certs.dat"
                            ' becomes "certs.mdat", the name the other methods read.
                            Dim fileName As String = filesArray(count).FullName.Substring(0, filesArray(count).FullName.Length - 3) & "mdat"
                            Utility.EncStringInFile(doc.InnerXml, fileName, strKey)
                            root = Nothing
                            doc = Nothing

                            ' The .dat file is deleted only after the new index is written;
                            ' datConvertito then ends the search.
                            File.Delete(filesArray(count).FullName)
                            datConvertito = True
                        End If
                        count += 1
                    End While
                End If

            End If
            Return True
        Catch ex As Exception
            log.Error("#5# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Decripta un certificato cifrato con il vecchio metodo
    ''' </summary>
    Private Shared Function DecrittografaCertificatoVecchio(ByVal strFile As String, ByVal key As String) As Byte()
        ' Decrypts with TripleDES2 keyed by key, then turns the string into bytes one character at
        ' a time with Asc. A character whose code exceeds 255 makes CByte throw. Any exception
        ' returns Nothing, which RiCrittografaVecchiCertificati takes as a sign to leave the file
        ' alone.
        Try
            Dim output() As Byte
            Dim infile() As Byte = Belleno.IO.File.FileToByte(strFile)
            Dim enc As New TripleDES2()
            enc.key = key

            Dim message As String = enc.Decrypt(infile)
            ' Exactly one byte per character; an empty message gives an empty array, not Nothing.
            output = New Byte(message.Length - 1) {}
            For i As Integer = 0 To message.Length - 1
                output(i) = CByte(Asc(message.Chars(i)))
            Next

            Return output
        Catch ex As Exception
            log.Error("#6# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return Nothing
        End Try
    End Function

    '''<summary>
    ''' Cripta o decripta una stringa con il vecchio metodo.
    ''' </summary>
    ''' <remarks>Funzione non riutilizzabile in alcun modo e soprattutto obsoleta</remarks>
    ''' <param name="strCrypt">ByRef, stringa da criptare/decriptare</param>
    ''' <param name="strKey">Stringa contenente la chiave da utilizzare per criptare/decriptare</param>
    ''' <param name="mode">0 se la funzione deve criptare, 1 se deve decriptare</param>
    ''' <returns>Intero corrispondente al risultato della funzione, negativo in caso di errore</returns>
    Private Shared Function OldCryptoString(ByRef strCrypt As String, ByVal strKey As String, ByVal mode As CRITTO_MODE) As Integer
        ' Runs AES through the native Crypto context functions in either direction. The key is
        ' packed into a zero-padded byte array, the text is taken as UTF-16 bytes, and result is
        ' the byte count the native call wrote, which sizes the copy back into strCrypt. An
        ' exception sets -1 and leaves strCrypt unchanged.
        Dim alg As IntPtr
        ' Upper bound 32 gives a 33-byte array; a key longer than 33 characters overflows it in
        ' GetCharArray.
        Dim CharString(32) As Byte
        Dim result As Int32
        Dim l_BytesOut As IntPtr
        Dim l_BytesInLen As Int32
        Dim bytesIn As Byte()

        If mode = CRITTO_MODE.CRITTOGRAFARE Then
            Try
                alg = Crypto.alloc_aes_context
                GetCharArray(CharString, strKey)

                Crypto.aes_set_key(alg, CharString, 256)
                ' UTF-16 doubles the length: "abc" gives 6 bytes.
                bytesIn = System.Text.Encoding.Unicode.GetBytes(strCrypt)
                l_BytesInLen = bytesIn.Length

                ' Output room is (len \ 15 + 1) * 16 + 1 bytes: 6 input bytes give 17, and 30 give
                ' 49.
                l_BytesOut = Marshal.AllocHGlobal(((l_BytesInLen \ 15) + 1) * 16 + 1) ' allocate for crypted string
                result = Crypto.aes_encrypt(alg, bytesIn, l_BytesOut, l_BytesInLen)
                ReDim bytesIn(result - 1)
                ' Only the result bytes written by the native call are copied out and decoded as
                ' UTF-16.
                Marshal.Copy(l_BytesOut, bytesIn, 0, result)

                strCrypt = System.Text.Encoding.Unicode.GetString(bytesIn)
            Catch ex As Exception
                log.Error("#7# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
                result = -1
            Finally
                ' FreeHGlobal does nothing with IntPtr.Zero, which l_BytesOut still holds if an
                ' exception comes before the allocation.
                Marshal.FreeHGlobal(l_BytesOut)
                Crypto.free_aes_context(alg)
            End Try

        ElseIf mode = CRITTO_MODE.DECRITTOGRAFARE Then
            Try
                alg = Crypto.alloc_aes_context
                GetCharArray(CharString, strKey)

                Crypto.aes_set_key(alg, CharString, 256)
                ' The ciphertext is taken as the UTF-16 bytes of strCrypt, matching how the
                ' encrypt branch turned its output bytes into a string.
                bytesIn = System.Text.Encoding.Unicode.GetBytes(strCrypt)
                l_BytesInLen = bytesIn.Length

                l_BytesOut = Marshal.AllocHGlobal(((l_BytesInLen \ 15) + 1) * 16 + 1) ' allocate for crypted string
                result = Crypto.aes_decrypt(alg, bytesIn, l_BytesOut, l_BytesInLen)

                ReDim bytesIn(result - 1)
                Marshal.Copy(l_BytesOut, bytesIn, 0, result)

                strCrypt = System.Text.Encoding.Unicode.GetString(bytesIn)
            Catch ex As Exception
                log.Error("#8# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
                result = -1
            Finally
                Marshal.FreeHGlobal(l_BytesOut)
                Crypto.free_aes_context(alg)
            End Try
        End If

        alg = Nothing
        CharString = Nothing
        bytesIn = Nothing
        l_BytesOut = Nothing

        ' The native byte count on success, -1 after an exception, and 0 for any mode other than
        ' the two handled.
        Return result
    End Function

    ''' <summary>
    ''' Zeroes CharString, then writes each key character's Asc code at the same index: key "ab"
    ''' gives 97, 98 and then zeros. An index past the end throws, and the exception is logged with
    ''' the earlier bytes already set; the function returns its default 0.
    ''' </summary>
    Private Shared Function GetCharArray(ByRef CharString() As Byte, ByVal key As String) As Int32
        Try
            For i As Integer = 0 To CharString.Length - 1
                CharString(i) = 0
            Next

            For i As Integer = 0 To key.Length - 1
                CharString(i) = Asc(key.Substring(i, 1))
            Next
        Catch ex As Exception
            log.Error("#9# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function
#End Region

#Region "DLL SIGNING123"

    ''' <summary>
    ''' Returns the volume serial number through the FileSystemObject COM object. A DriveLetter such
    ''' as "C" picks that drive; an empty one uses the drive of the current directory. Math.Abs
    ''' keeps the value non-negative, and -1 means the drive was not ready. Callers use it as the
    ''' text prefix of every certificate key, so moving to another volume changes the key.
    ''' </summary>
    Private Shared Function GetDriveSerialNumber(Optional ByVal DriveLetter As String = "") As Long

        Dim objFSO As Object = CreateObject("Scripting.FileSystemObject")
        Dim objDrive As Object
        Dim serial As Integer
        If DriveLetter <> "" Then
            objDrive = objFSO.GetDrive(DriveLetter)
        Else
            objDrive = objFSO.GetDrive(objFSO.GetDriveName(CurDir))
        End If
        With objDrive
            If .IsReady Then
                serial = Math.Abs(.SerialNumber)
            Else
                serial = -1
            End If
        End With
        objDrive = Nothing
        objFSO = Nothing
        Return serial

    End Function

#End Region

#Region "Gestione GINA HW token"

    ''' <summary>
    ''' Chooses the logon mechanism by the Windows version string: "Vista" uses the
    ''' credential-provider helper, and anything else uses the GINA registry value. Returns 0 on
    ''' success and otherwise a negative code or the helper's exit code.
    ''' </summary>
    Public Shared Function installGINA(ByVal path As String) As Integer
        If Sistema.Utility.VersioneWindows().Equals("Vista") Then
            Return InstallaCredentialProvider()
        Else
            Return InstallaGinaMobile(path)
        End If
    End Function

    ''' <summary>
    ''' Runs the helper executable with /i_CP and waits for it. Exit code 1 means success and
    ''' becomes 0; any other exit code is logged and returned as is, and an exception gives -1. The
    ''' return value is set in Finally by assigning to the function name.
    ''' </summary>
    Private Shared Function InstallaCredentialProvider() As Integer
        Dim errInst As Integer = 0
        Try

            Dim p As New Process()
            ' Specify the program we want to run and any parameters it will need.
            With p.StartInfo
                .Arguments = "/i_CP"
                .FileName = "MnkServices.exe"
                .UseShellExecute = True
                .CreateNoWindow = True
            End With
            ' Start the process.
            p.Start()
            ' Wait for the process to exit.
            p.WaitForExit()
            Dim exitCode As Integer = p.ExitCode
            If exitCode.Equals(1) Then
                errInst = 0
            Else
                log.Error("Errore Installazione Gina: " & exitCode.ToString)
                errInst = exitCode
            End If
        Catch ex As Exception
            log.Error("#10# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            errInst = -1
        Finally
            InstallaCredentialProvider = errInst
        End Try
    End Function

    ''' <summary>
    ''' Copies the GINA DLL from path into the system directory, overwriting any existing copy, then
    ''' registers it under Winlogon GinaDLL only if that value is absent. -10 means a value was
    ''' already set, though the copy has still happened. Exceptions map to -11 through -17 by type,
    ''' and to -1 otherwise.
    ''' </summary>
    Private Shared Function InstallaGinaMobile(ByVal path As String) As Integer
        Dim winlogonKey As RegistryKey = Nothing
        Dim errInst As Integer = 0
        Try
            'Importare sgina.dll nella directory di system
            System.IO.File.Copy(path & "\sgina.dll", Environment.SystemDirectory & "\sgina.dll", True)

            ' OpenSubKey returns Nothing when the key is missing; the GetValue call then throws
            ' NullReferenceException, which is reported as -1.
            winlogonKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", True)

            ' In VB, comparing to Nothing also matches an empty string, so an empty GinaDLL value
            ' counts as absent and is overwritten.
            If winlogonKey.GetValue("GinaDLL") = Nothing Then 'Chiave non esistente
                winlogonKey.SetValue("GinaDLL", "sGina.dll")
            Else
                errInst = -10
                'DLL Gina già installata!
            End If

        Catch exArgNull As ArgumentNullException
            ' ArgumentNullException is caught before its base ArgumentException, and the file and
            ' directory exceptions before the general handler, so each keeps its own code.
            log.Error("installGINA - eccezione -11: " & exArgNull.Message & vbCrLf & "sorgente: " & exArgNull.StackTrace)
            errInst = -11
        Catch exArg As ArgumentException
            log.Error("installGINA - eccezione -12: " & exArg.Message & vbCrLf & "sorgente: " & exArg.StackTrace)
            errInst = -12
        Catch exObjDisp As ObjectDisposedException
            log.Error("installGINA - eccezione -13: " & exObjDisp.Message & vbCrLf & "sorgente: " & exObjDisp.StackTrace)
            errInst = -13
        Catch exSec As System.Security.SecurityException
            log.Error("installGINA - eccezione -14: " & exSec.Message & vbCrLf & "sorgente: " & exSec.StackTrace)
            errInst = -14
        Catch exFileNF As FileNotFoundException
            log.Error("installGINA - eccezione -15: " & exFileNF.Message & vbCrLf & "sorgente: " & exFileNF.StackTrace)
            errInst = -15
        Catch exDirNF As DirectoryNotFoundException
            log.Error("installGINA - eccezione -16: " & exDirNF.Message & vbCrLf & "sorgente: " & exDirNF.StackTrace)
            errInst = -16
        Catch exUnAuthAcc As UnauthorizedAccessException
            log.Error("installGINA - eccezione -17: " & exUnAuthAcc.Message & vbCrLf & "sorgente: " & exUnAuthAcc.StackTrace)
            errInst = -17
        Catch ex As Exception
            log.Error("installGINA - eccezione -1: " & ex.Message & vbCrLf & "sorgente: " & ex.StackTrace)
            errInst = -1
        Finally
            ' The key is closed on every path, including after an exception.
            If winlogonKey IsNot Nothing Then
                winlogonKey.Close()
            End If
        End Try
        Return errInst
    End Function

    ''' <summary>
    ''' Uses the same version test as installGINA, so install and uninstall take the same route on
    ''' one machine.
    ''' </summary>
    Public Shared Function uninstallGINA(ByVal path As String) As Integer
        If Sistema.Utility.VersioneWindows().Equals("Vista") Then
            Return UninstallaCredentialProvider()
        Else
            Return UninstallaGinaMobile(path)
        End If
    End Function

    ''' <summary>
    ''' Same process pattern as InstallaCredentialProvider, with /u_CP; here exit code 2, not 1,
    ''' means success.
    ''' </summary>
    Private Shared Function UninstallaCredentialProvider() As Integer
        Dim errUninst As Integer = 0
        Try
            Dim p As New Process()
            ' Specify the program we want to run and any parameters it will need.
            With p.StartInfo
                .Arguments = "/u_CP"
                .FileName = "MnkServices.exe"
                .UseShellExecute = True
                .CreateNoWindow = True
            End With
            ' Start the process.
            p.Start()
            ' Wait for the process to exit.
            p.WaitForExit()
            Dim exitCode As Integer = p.ExitCode
            If exitCode.Equals(2) Then
                errUninst = 0
            Else
                log.Error("Errore Disinstallazione Gina: " & exitCode.ToString)
                errUninst = exitCode
            End If
        Catch ex As Exception
            log.Error("#11# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            errUninst = -1
        Finally
            UninstallaCredentialProvider = errUninst
        End Try
    End Function

    ''' <summary>
    ''' Removes the Winlogon GinaDLL value whatever DLL it names, or returns -10 if none is set. The
    ''' DLL copied into the system directory stays in place.
    ''' </summary>
    Private Shared Function UninstallaGinaMobile(ByVal path As String) As Integer
        Dim winlogonKey As RegistryKey = Nothing
        Dim errUninst As Integer = 0
        Try

            winlogonKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", True)

            ' Same VB comparison with Nothing as on install: an empty value counts as not set and
            ' gives -10.
            If winlogonKey.GetValue("GinaDLL") <> Nothing Then
                winlogonKey.DeleteValue("GinaDLL")
            Else
                errUninst = -10
            End If

        Catch exArgNull As ArgumentNullException
            log.Error("installGINA - eccezione -11: " & exArgNull.Message & vbCrLf & "sorgente: " & exArgNull.StackTrace)
            errUninst = -11
        Catch exArg As ArgumentException
            log.Error("installGINA - eccezione -12: " & exArg.Message & vbCrLf & "sorgente: " & exArg.StackTrace)
            errUninst = -12
        Catch exObjDisp As ObjectDisposedException
            log.Error("installGINA - eccezione -13: " & exObjDisp.Message & vbCrLf & "sorgente: " & exObjDisp.StackTrace)
            errUninst = -13
        Catch exSec As System.Security.SecurityException
            log.Error("installGINA - eccezione -14: " & exSec.Message & vbCrLf & "sorgente: " & exSec.StackTrace)
            errUninst = -14
        Catch exFileNF As FileNotFoundException
            log.Error("installGINA - eccezione -15: " & exFileNF.Message & vbCrLf & "sorgente: " & exFileNF.StackTrace)
            errUninst = -15
        Catch exDirNF As DirectoryNotFoundException
            log.Error("installGINA - eccezione -16: " & exDirNF.Message & vbCrLf & "sorgente: " & exDirNF.StackTrace)
            errUninst = -16
        Catch exUnAuth As UnauthorizedAccessException
            log.Error("installGINA - eccezione -17: " & exUnAuth.Message & vbCrLf & "sorgente: " & exUnAuth.StackTrace)
            errUninst = -17
        Catch ex As Exception
            log.Error("installGINA - eccezione -1: " & ex.Message & vbCrLf & "sorgente: " & ex.StackTrace)
            errUninst = -1
        Finally
            If winlogonKey IsNot Nothing Then
                winlogonKey.Close()
            End If
        End Try
        Return errUninst
    End Function

#End Region

#Region "Windows User Management"

    ''' <summary>
    ''' True when the native read returns a non-zero buffer for the current PIN, taken to mean a
    ''' user record is stored; 20000 is the length passed to the read.
    ''' </summary>
    Public Shared Function SomeUsers() As Boolean
        Try
            Dim lenght As Integer = 20000
            Dim bufferPtr As IntPtr = IntPtr.Zero
            bufferPtr = BellenoUtility.WindowsLogin.ReadTokenInfo(main.myCPin.PIN.ToCharArray(), lenght)
            If Not bufferPtr.Equals(IntPtr.Zero) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            log.Error("#12# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function

    Public Shared Function AggiungiUtente(ByVal pin As String, ByVal user As String, ByVal pwd As String, ByVal domain As String) As Boolean
        Try
            ' The record format is user,password,DOMAIN, with the domain upper-cased.
            ' CambiaPassword expects the password to be the second comma-separated field, so a
            ' comma inside the user or password shifts the fields.
            Dim recordUtente As String = String.Join(",", New String() {user, pwd, domain.ToUpper})
            ' -1 is the only failure code checked. An exception is logged and the function ends
            ' without Return, giving False.
            If BellenoUtility.WindowsLogin.WriteTokenInfo(main.myCPin.PIN.ToCharArray(), recordUtente.ToCharArray(), recordUtente.Length) = -1 Then
                log.Error("AggiungiUtente - errore sGina")
                Return False
            End If
            Return True
        Catch ex As Exception
            log.Error("#13# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Reads the stored record, splits it on commas, replaces field 1 and writes it back under the
    ''' same PIN. Returns False when nothing is stored, when the write gives -1, or after an
    ''' exception, such as a record with no comma, where index 1 does not exist.
    ''' </summary>
    Public Shared Function CambiaPassword(ByVal user As String, ByVal oldPwd As String, ByVal domain As String, ByVal newPwd As String) As Boolean
        Try
            Dim lenght As Integer = 20000
            Dim bufferPtr As IntPtr = IntPtr.Zero
            bufferPtr = BellenoUtility.WindowsLogin.ReadTokenInfo(main.myCPin.PIN.ToCharArray(), lenght)
            If Not bufferPtr.Equals(IntPtr.Zero) Then
                ' The buffer is read as a null-terminated ANSI string; "user1,old,DOM" becomes
                ' "user1,new,DOM".
                Dim tempStr As String = Marshal.PtrToStringAnsi(bufferPtr)
                Dim tempArr() As String = tempStr.Split(","c)
                tempArr(1) = newPwd
                tempStr = String.Join(",", tempArr)

                If BellenoUtility.WindowsLogin.WriteTokenInfo(main.myCPin.PIN.ToCharArray(), tempStr.ToCharArray(), tempStr.Length) = -1 Then
                    log.Error("CambiaPassword - errore sGina")
                    Return False
                End If

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            log.Error("#14# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Deletes users.mmnk from the startup folder. A missing file is not an error and still returns
    ''' True, while an exception is logged and gives False.
    ''' </summary>
    Public Shared Function RimuoviUtente() As Boolean
        Try
            Dim path As String = Application.StartupPath & "\users.mmnk"
            If File.Exists(path) Then
                File.Delete(path)
            End If
            Return True
        Catch ex As Exception
            log.Error("#15# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Function

#End Region

End Class
