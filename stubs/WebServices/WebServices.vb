' Stand-in for the maker's web services, which cannot be had here: the licence, activation and
' provisioning server (AutoEnroll of ws_certEnrollNew and wsEnroll, the provisioning Attivazione,
' wsAttivazione), the update server (wsUpdater.Updater) and the backup service (wsMacro.FileSyn).
'
'   mono WebServices.exe <port> <updatesFolder> [<backupsFolder>]
'
' Listens on http://127.0.0.1:<port>/ (any path) and answers SOAP 1.1 document/literal, wrapped,
' in the shape the program's proxies read. The operation is found from the SOAPAction header, or
' from the body's first element when the header is missing. Every request and answer is written
' to stdout.
'
' The licence server always refuses: each operation answers the value its caller reads as not
' found, not activated, not sent or error, and leaves the ByRef results empty (no certificate, no
' serials). No argument changes that.
'
' The update server answers CheckUpdate(versionString, currentVersion) from the files in
' <updatesFolder>: the newest file named <versionString>_<version>.<ext> (Office_2.2.zip,
' Office_Vista_2.2.zip, Trial_1.0.zip) whose version is newer than currentVersion, or "".
'
' The backup service keeps one backup per certificate serial number and e-mail (the arguments of
' StartTransaction; both are "" without a certificate) in a folder of <backupsFolder>, by default
' FileSyn beside <updatesFolder>: backup.xml with the date, the macros in the order they were
' sent (their fields, their bytes and notes as sent, encrypted by the program) and the identity.
' StartTransaction opens a transaction and gives its id; a backup is PutMacro/PutIdentita and
' StopBackup, which replaces the kept backup; a restore is GetIdentita, GetMacro 1..n and
' StopRestore. Transactions live until their Stop, in memory. A serial and e-mail never backed
' up have an empty backup. Every serial counts as valid and as having bought the service, so the
' codes for "not bought" and "serial not valid" are never answered.
'
' Operations not listed in Answer get a SOAP fault. A new operation is one more Case in Answer.
'
' Besides SOAP, a plain HTTP GET of /updates/<name> answers the file <name> of <updatesFolder>
' (what MnkServices.exe get_update downloads), or 404 when there is no such file or the name
' has a path part.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Module WebServices

    ' Namespaces of the services, as in the proxies' SoapDocumentMethod attributes.
    Private Const NS_ENROLL As String = "http://tempuri.org/"
    Private Const NS_PROVISIONING As String = "http://tempuri.org/ws_ProvisioningBelleno/Attivazione"
    Private Const NS_ATTIVAZIONE As String = "http://tempuri.org/belleno/Attivazione"
    Private Const NS_UPDATER As String = "http://tempuri.org/belleno/Updater"
    Private Const NS_FILESYN As String = "http://tempuri.org/belleno/FileSyn"

    ' Element names of the two Enroll operations (ws_certEnrollNew and wsEnroll); the action is
    ' the namespace followed by the name.
    Private Const ENROLL_NEW As String = "Rilascia un CER o un PFX secondo la versione tramite CL e Emailrif del cliente"
    Private Const ENROLL_OLD As String = "Rilascia un CER o un PFX secondo la versione"

    ' Refusal values, named after the program's own enums.
    Private Const ENROLL_ERROR As Integer = -1            ' CAttivazione.Attiva passes -1 on as its error -1
    Private Const COMPLETA_ERROR As Integer = -1          ' CAttivazione.Attiva: -1 turns the result into -7
    Private Const CODICE_NOT_FOUND As Integer = -2        ' frmRegister.VerificaCodiceLicenza: "code not found"
    Private Const EMAIL_NOT_VALID As Integer = -2         ' frmRegister.VerificaEmailRiferimento: "e-mail not valid"
    Private Const CACHE_DATA_NOT_FOUND As Integer = -1    ' Attivazione.ResultCache.DataNotFound
    Private Const REG_REFUSED As Integer = -1             ' anything but Attivazione.ResultReg.OK (0)
    Private Const ATTIVA_REFUSED As Integer = -1          ' anything but ResultAttiva.OK (0)
    Private Const EMAIL_CL_ERRORE As Integer = 0          ' Attivazione.EmailCL.Errore (2, CLNOTfound, is read as "sent")

    ' Results of the backup service, as CBackupRestore reads them.
    Private Const SYN_OK As Integer = 0
    Private Const PUTMACRO_NO_TRANSACTION As Integer = -4 ' PutMacro: transaction not started (BackupServer -11)
    Private Const PUTMACRO_NOT_STORED As Integer = -5     ' PutMacro: this macro not stored, the others go on
    Private Const PUTIDENTITA_NO_TRANSACTION As Integer = -3
    Private Const PUTIDENTITA_ERROR As Integer = -5
    Private Const GET_NOT_FOUND As Integer = -1           ' GetIdentita/GetMacro: nothing there ("query failed")
    Private Const GET_NO_TRANSACTION As Integer = -3      ' GetIdentita/GetMacro: id not valid (RestoreServer -13)
    Private Const STOP_NO_TRANSACTION As Integer = 1      ' StopBackup/StopRestore: id not valid
    Private Const STOP_COUNT_DIFFERS As Integer = 2       ' StopBackup: the count differs from the macros stored

    Private m_updatesFolder As String
    Private m_backupsFolder As String

    ''' <summary>One open transaction of the backup service.</summary>
    Private Class Transazione
        Public Serial As String
        Public Email As String
        ' What a backup has sent so far: macro elements and the identity (base64).
        Public Macros As New List(Of XmlElement)
        Public Identita As String
        ' The kept backup a restore reads, loaded at its first read.
        Public Letto As XmlDocument
    End Class

    Private ReadOnly m_transazioni As New Dictionary(Of String, Transazione)

    Sub Main(ByVal args() As String)
        Dim port As Integer
        If args.Length < 2 OrElse Not Integer.TryParse(args(0), port) Then
            Console.Error.WriteLine("usage: mono WebServices.exe <port> <updatesFolder> [<backupsFolder>]")
            Environment.Exit(2)
        End If
        m_updatesFolder = Path.GetFullPath(args(1))
        If args.Length > 2 Then
            m_backupsFolder = Path.GetFullPath(args(2))
        Else
            m_backupsFolder = Path.Combine(Path.GetDirectoryName(m_updatesFolder.TrimEnd(Path.DirectorySeparatorChar)), "FileSyn")
        End If

        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("WebServices listening on http://127.0.0.1:" & port & "/, updates folder " & m_updatesFolder & ", backups folder " & m_backupsFolder)

        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Serve(ctx)
            Catch ex As Exception
                Console.WriteLine("!! " & ex.ToString())
                Try
                    ctx.Response.Abort()
                Catch
                End Try
            End Try
        Loop
    End Sub

    Private Sub Serve(ByVal ctx As HttpListenerContext)
        ' The path as sent: Request.Url has its escapes already undone (%23 would end the path).
        Dim rawPath As String = ctx.Request.RawUrl.Split("?"c)(0)
        If ctx.Request.HttpMethod = "GET" AndAlso rawPath.StartsWith("/updates/") Then
            ServeUpdateFile(ctx, Uri.UnescapeDataString(rawPath.Substring("/updates/".Length)))
            Return
        End If

        Dim body As String
        Using reader As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using

        Dim action As String = If(ctx.Request.Headers("SOAPAction"), "").Trim().Trim(""""c)
        Dim op As XmlElement = Nothing
        Try
            Dim doc As New XmlDocument()
            ' Values are read as sent, blank ones included (the backup keeps macro fields).
            doc.PreserveWhitespace = True
            doc.LoadXml(body)
            For Each n As XmlNode In doc.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")
                For Each child As XmlNode In n.ChildNodes
                    If child.NodeType = XmlNodeType.Element Then
                        op = CType(child, XmlElement)
                        Exit For
                    End If
                Next
                Exit For
            Next
        Catch ex As XmlException
            ' Left without an operation: answered with a fault below.
        End Try
        If action = "" AndAlso op IsNot Nothing Then
            action = op.NamespaceURI & If(op.NamespaceURI.EndsWith("/"), "", "/") & XmlConvert.DecodeName(op.LocalName)
        End If

        Console.WriteLine(">> " & DateTime.Now.ToString("HH:mm:ss") & " " & ctx.Request.HttpMethod & " " & ctx.Request.Url.AbsolutePath & " SOAPAction: " & action)
        Console.WriteLine(body)

        Dim content As String = Nothing
        If op IsNot Nothing Then content = Answer(action, op)

        Dim message As String
        If content IsNot Nothing Then
            ctx.Response.StatusCode = 200
            message = SoapEnvelope(content)
        Else
            ctx.Response.StatusCode = 500
            message = SoapEnvelope("<soap:Fault><faultcode>soap:Client</faultcode><faultstring>" & _
                                SecurityElement.Escape("Operation not handled by this stand-in: " & action) & _
                                "</faultstring></soap:Fault>")
        End If

        Console.WriteLine("<< " & ctx.Response.StatusCode)
        Console.WriteLine(message)

        Dim bytes() As Byte = New UTF8Encoding(False).GetBytes(message)
        ctx.Response.ContentType = "text/xml; charset=utf-8"
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.OutputStream.Close()
    End Sub

    ''' <summary>GET /updates/&lt;name&gt;: the file &lt;name&gt; of the updates folder, or 404.</summary>
    Private Sub ServeUpdateFile(ByVal ctx As HttpListenerContext, ByVal name As String)
        Console.WriteLine(">> " & DateTime.Now.ToString("HH:mm:ss") & " GET " & ctx.Request.RawUrl)

        If name = "" OrElse name = "." OrElse name = ".." OrElse name.IndexOfAny(New Char() {"/"c, "\"c}) >= 0 OrElse _
           name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse Not File.Exists(Path.Combine(m_updatesFolder, name)) Then
            ctx.Response.StatusCode = 404
            Console.WriteLine("<< 404")
            ctx.Response.OutputStream.Close()
            Return
        End If

        Using input As FileStream = File.OpenRead(Path.Combine(m_updatesFolder, name))
            ctx.Response.StatusCode = 200
            ctx.Response.ContentType = "application/octet-stream"
            ctx.Response.ContentLength64 = input.Length
            Console.WriteLine("<< 200 " & input.Length & " bytes")
            input.CopyTo(ctx.Response.OutputStream)
        End Using
        ctx.Response.OutputStream.Close()
    End Sub

    ''' <summary>
    ''' The body of the answer to one operation (the "&lt;Op&gt;Response" wrapper), or Nothing
    ''' when the operation is not handled. Results come first, then the ByRef parameters in the
    ''' order of the proxy's parameter list.
    ''' </summary>
    Private Function Answer(ByVal action As String, ByVal req As XmlElement) As String
        Select Case action

            ' ---- Licence server: AutoEnroll (ws_certEnrollNew and wsEnroll) ----
            Case NS_ENROLL & ENROLL_NEW
                ' ByRef: version, certificate, Lista, IDDettaglioordine. No certificate, no serials.
                Return Reply(NS_ENROLL, ENROLL_NEW, V(ENROLL_NEW & "Result", ENROLL_ERROR), V("version", "MOBILE"), V("IDDettaglioordine", 0))
            Case NS_ENROLL & ENROLL_OLD
                ' ByRef: myUtente, version, certificate, Lista. No user, certificate or serials.
                Return Reply(NS_ENROLL, ENROLL_OLD, V(ENROLL_OLD & "Result", ENROLL_ERROR), V("version", "MOBILE"))
            Case NS_ENROLL & "CompletaAttivazione"
                Return Reply(NS_ENROLL, "CompletaAttivazione", V("CompletaAttivazioneResult", COMPLETA_ERROR))
            Case NS_ENROLL & "Check"
                Return Reply(NS_ENROLL, "Check", V("CheckResult", ""))

            ' ---- Licence server: wsAttivazione ----
            Case NS_ATTIVAZIONE & "/InviaCredenziali"
                Return Reply(NS_ATTIVAZIONE, "InviaCredenziali", V("InviaCredenzialiResult", EMAIL_CL_ERRORE))

            ' ---- Licence server: provisioning Attivazione ----
            Case NS_PROVISIONING & "/VerificaCodice"
                Return Reply(NS_PROVISIONING, "VerificaCodice", E("VerificaCodiceResult", _
                    V("result", CODICE_NOT_FOUND), V("resultDescription", "Codice licenza non trovato"), _
                    V("sfCodiceID", ""), V("sfProductId", ""), V("numAttivazioni", 0)))
            Case NS_PROVISIONING & "/VerificaEmailRif"
                Return Reply(NS_PROVISIONING, "VerificaEmailRif", E("VerificaEmailRifResult", _
                    V("result", EMAIL_NOT_VALID), V("resultDescription", "Email non valida"), V("CodiceAssociato", "")))
            Case NS_PROVISIONING & "/RegistraAnagrafica"
                Return Reply(NS_PROVISIONING, "RegistraAnagrafica", Registrazione("RegistraAnagraficaResult", "Registrazione non riuscita"))
            Case NS_PROVISIONING & "/RecuperaAnagrafica"
                Return Reply(NS_PROVISIONING, "RecuperaAnagrafica", Registrazione("RecuperaAnagraficaResult", "Anagrafica non trovata"))
            Case NS_PROVISIONING & "/AttivaCodice"
                Return Reply(NS_PROVISIONING, "AttivaCodice", V("AttivaCodiceResult", ATTIVA_REFUSED))
            Case NS_PROVISIONING & "/GeneraProductActivationKey"
                Return Reply(NS_PROVISIONING, "GeneraProductActivationKey", V("GeneraProductActivationKeyResult", ""))
            Case NS_PROVISIONING & "/SaveChache"
                Return Reply(NS_PROVISIONING, "SaveChache", V("SaveChacheResult", False))
            Case NS_PROVISIONING & "/LoadChacheCLPAK"
                Return Reply(NS_PROVISIONING, "LoadChacheCLPAK", Cache("LoadChacheCLPAKResult"))
            Case NS_PROVISIONING & "/LoadChacheCLEmail"
                Return Reply(NS_PROVISIONING, "LoadChacheCLEmail", Cache("LoadChacheCLEmailResult"))
            Case NS_PROVISIONING & "/DELChacheEmail"
                Return Reply(NS_PROVISIONING, "DELChacheEmail", V("DELChacheEmailResult", CACHE_DATA_NOT_FOUND))
            Case NS_PROVISIONING & "/SendEmailPAK"
                Return Reply(NS_PROVISIONING, "SendEmailPAK", V("SendEmailPAKResult", False))
            Case NS_PROVISIONING & "/InviaCredenziali"
                Return Reply(NS_PROVISIONING, "InviaCredenziali", V("InviaCredenzialiResult", EMAIL_CL_ERRORE))
            Case NS_PROVISIONING & "/InviaCLfromChache"
                Return Reply(NS_PROVISIONING, "InviaCLfromChache", V("InviaCLfromChacheResult", EMAIL_CL_ERRORE))
            Case NS_PROVISIONING & "/CompletAttivazione"
                Return Reply(NS_PROVISIONING, "CompletAttivazione", V("CompletAttivazioneResult", False))
            Case NS_PROVISIONING & "/InviaAttivazioneCompleta"
                Return Reply(NS_PROVISIONING, "InviaAttivazioneCompleta", V("InviaAttivazioneCompletaResult", EMAIL_CL_ERRORE))
            Case NS_PROVISIONING & "/findIDCLIbyCL"
                ' frmRegister.RecuperaVeccchioCli reads every id <= 0 as "no previous client".
                Return Reply(NS_PROVISIONING, "findIDCLIbyCL", V("findIDCLIbyCLResult", 0))
            Case NS_PROVISIONING & "/getEmailRIF"
                ' frmProductKey.CLJustUsed compares it with the cached e-mail: never equal.
                Return Reply(NS_PROVISIONING, "getEmailRIF", V("getEmailRIFResult", ""))
            Case NS_PROVISIONING & "/AggiornaUtenza"
                ' frmProductKey.UpdateUtenza reads it with CBool: "False" is a clean failure.
                Return Reply(NS_PROVISIONING, "AggiornaUtenza", V("AggiornaUtenzaResult", "False"))
            Case NS_PROVISIONING & "/ResetOrdine"
                Return Reply(NS_PROVISIONING, "ResetOrdine", V("ResetOrdineResult", False))

            ' ---- Update server ----
            Case NS_UPDATER & "/CheckUpdate"
                Return Reply(NS_UPDATER, "CheckUpdate", V("CheckUpdateResult", NewestUpdate(Arg(req, "versionString"), Arg(req, "currentVersion"))))

            ' ---- Backup service: wsMacro.FileSyn ----
            Case NS_FILESYN & "/StartTransaction"
                Return StartTransaction(req)
            Case NS_FILESYN & "/PutMacro"
                Return Reply(NS_FILESYN, "PutMacro", V("PutMacroResult", PutMacro(req)))
            Case NS_FILESYN & "/PutMacroWithNotes"
                ' The proxy's PutMacro overload with notes.
                Return Reply(NS_FILESYN, "PutMacroWithNotes", V("PutMacroWithNotesResult", PutMacro(req)))
            Case NS_FILESYN & "/PutIdentita"
                Return Reply(NS_FILESYN, "PutIdentita", V("PutIdentitaResult", PutIdentita(req)))
            Case NS_FILESYN & "/StopBackup"
                Return Reply(NS_FILESYN, "StopBackup", V("StopBackupResult", StopBackup(req)))
            Case NS_FILESYN & "/GetIdentita"
                Return GetIdentita(req)
            Case NS_FILESYN & "/GetMacro"
                Return GetMacro(req)
            Case NS_FILESYN & "/StopRestore"
                Dim id As String = Arg(req, "idTrans")
                If Not m_transazioni.Remove(id) Then Return Reply(NS_FILESYN, "StopRestore", V("StopRestoreResult", STOP_NO_TRANSACTION))
                Return Reply(NS_FILESYN, "StopRestore", V("StopRestoreResult", SYN_OK))
            Case NS_FILESYN & "/RecuperoInfoBackup"
                Return RecuperoInfoBackup(req)

            Case Else
                Return Nothing
        End Select
    End Function

    ' ---- Backup service ----

    ''' <summary>
    ''' A new transaction for (serialNumber, email), answered True with its id; False when the
    ''' request lacks either.
    ''' </summary>
    Private Function StartTransaction(ByVal req As XmlElement) As String
        Dim serial As XmlElement = Child(req, "serialNumber")
        Dim email As XmlElement = Child(req, "email")
        If serial Is Nothing OrElse email Is Nothing Then
            Return Reply(NS_FILESYN, "StartTransaction", V("StartTransactionResult", False), V("idTrans", ""))
        End If
        Dim t As New Transazione()
        t.Serial = serial.InnerText
        t.Email = email.InnerText
        Dim id As String = Guid.NewGuid().ToString("N")
        m_transazioni.Add(id, t)
        Return Reply(NS_FILESYN, "StartTransaction", V("StartTransactionResult", True), V("idTrans", id))
    End Function

    ''' <summary>
    ''' Adds the macro (campi, macro and, with notes, notes) to the transaction's backup and gives
    ''' its position from 1.
    ''' </summary>
    Private Function PutMacro(ByVal req As XmlElement) As Integer
        Dim t As Transazione = Nothing
        If Not m_transazioni.TryGetValue(Arg(req, "idTrans"), t) Then Return PUTMACRO_NO_TRANSACTION
        Dim campi As XmlElement = Child(req, "campi")
        Dim bytes As String = Arg(req, "macro")
        If campi Is Nothing OrElse bytes = "" OrElse Not IsBase64(bytes) Then Return PUTMACRO_NOT_STORED

        Dim doc As New XmlDocument()
        Dim macro As XmlElement = doc.CreateElement("macro")
        Dim fields As XmlElement = doc.CreateElement("campi")
        macro.AppendChild(fields)
        ' Fields the proxy left out (Nothing strings) stay out.
        For Each field As XmlNode In campi.ChildNodes
            If field.NodeType = XmlNodeType.Element Then
                fields.AppendChild(doc.CreateElement(field.LocalName)).InnerText = field.InnerText
            End If
        Next
        macro.AppendChild(doc.CreateElement("file")).InnerText = bytes
        Dim notes As String = Arg(req, "notes")
        If notes <> "" AndAlso IsBase64(notes) Then macro.AppendChild(doc.CreateElement("notes")).InnerText = notes
        t.Macros.Add(macro)
        Return t.Macros.Count
    End Function

    Private Function PutIdentita(ByVal req As XmlElement) As Integer
        Dim t As Transazione = Nothing
        If Not m_transazioni.TryGetValue(Arg(req, "idTrans"), t) Then Return PUTIDENTITA_NO_TRANSACTION
        Dim bytes As String = Arg(req, "identita")
        If bytes = "" OrElse Not IsBase64(bytes) Then Return PUTIDENTITA_ERROR
        t.Identita = bytes
        Return SYN_OK
    End Function

    ''' <summary>
    ''' Ends a backup: when numeroMacro is the number of macros stored in it, the transaction's
    ''' macros and identity replace the kept backup, dated now.
    ''' </summary>
    Private Function StopBackup(ByVal req As XmlElement) As Integer
        Dim id As String = Arg(req, "idTrans")
        Dim t As Transazione = Nothing
        If Not m_transazioni.TryGetValue(id, t) Then Return STOP_NO_TRANSACTION
        m_transazioni.Remove(id)
        Dim numero As Integer
        If Not Integer.TryParse(Arg(req, "numeroMacro"), numero) OrElse numero <> t.Macros.Count Then Return STOP_COUNT_DIFFERS

        ' Kept as sent: no indentation is added to the fields' text.
        Dim doc As New XmlDocument()
        doc.PreserveWhitespace = True
        Dim root As XmlElement = doc.CreateElement("backup")
        doc.AppendChild(root)
        root.SetAttribute("serialNumber", t.Serial)
        root.SetAttribute("email", t.Email)
        root.SetAttribute("date", XmlConvert.ToString(DateTime.Now, XmlDateTimeSerializationMode.RoundtripKind))
        For Each macro As XmlElement In t.Macros
            root.AppendChild(doc.ImportNode(macro, True))
        Next
        If t.Identita IsNot Nothing Then root.AppendChild(doc.CreateElement("identita")).InnerText = t.Identita

        Dim folder As String = BackupFolder(t.Serial, t.Email)
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, "backup.xml")
        doc.Save(file & ".new")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        IO.File.Move(file & ".new", file)
        Return SYN_OK
    End Function

    Private Function GetIdentita(ByVal req As XmlElement) As String
        Dim t As Transazione = Nothing
        If Not m_transazioni.TryGetValue(Arg(req, "idTrans"), t) Then Return Reply(NS_FILESYN, "GetIdentita", V("GetIdentitaResult", GET_NO_TRANSACTION))
        Dim identita As XmlElement = Child(Letto(t).DocumentElement, "identita")
        If identita Is Nothing Then Return Reply(NS_FILESYN, "GetIdentita", V("GetIdentitaResult", GET_NOT_FOUND))
        Return Reply(NS_FILESYN, "GetIdentita", V("GetIdentitaResult", SYN_OK), V("identita", identita.InnerText))
    End Function

    ''' <summary>The macro at posizione (from 1) of the kept backup: campi, macro and notes.</summary>
    Private Function GetMacro(ByVal req As XmlElement) As String
        Dim t As Transazione = Nothing
        If Not m_transazioni.TryGetValue(Arg(req, "idTrans"), t) Then Return Reply(NS_FILESYN, "GetMacro", V("GetMacroResult", GET_NO_TRANSACTION))
        Dim macros As List(Of XmlElement) = Elements(Letto(t).DocumentElement, "macro")
        Dim posizione As Integer
        If Not Integer.TryParse(Arg(req, "posizione"), posizione) OrElse posizione < 1 OrElse posizione > macros.Count Then
            Return Reply(NS_FILESYN, "GetMacro", V("GetMacroResult", GET_NOT_FOUND))
        End If

        Dim macro As XmlElement = macros(posizione - 1)
        Dim fields As New StringBuilder()
        For Each field As XmlElement In Elements(Child(macro, "campi"), Nothing)
            fields.Append(V(XmlConvert.DecodeName(field.LocalName), field.InnerText))
        Next
        Dim notes As XmlElement = Child(macro, "notes")
        Return Reply(NS_FILESYN, "GetMacro", V("GetMacroResult", SYN_OK), E("campi", fields.ToString()), _
                     V("macro", Child(macro, "file").InnerText), If(notes Is Nothing, "", V("notes", notes.InnerText)))
    End Function

    ''' <summary>
    ''' datiCertificato is (serial number, e-mail); infoBackup comes back as (number of macros
    ''' kept, date of the backup), the date nil when there is none. False when datiCertificato
    ''' lacks either.
    ''' </summary>
    Private Function RecuperoInfoBackup(ByVal req As XmlElement) As String
        Dim dati As List(Of XmlElement) = Elements(Child(req, "datiCertificato"), Nothing)
        If dati.Count < 2 Then
            Return Reply(NS_FILESYN, "RecuperoInfoBackup", V("RecuperoInfoBackupResult", False), E("infoBackup"))
        End If
        Dim kept As XmlElement = Leggi(dati(0).InnerText, dati(1).InnerText).DocumentElement
        Dim data As String = "<anyType xsi:nil=""true"" />"
        If kept.HasAttribute("date") Then data = "<anyType xsi:type=""xsd:dateTime"">" & kept.GetAttribute("date") & "</anyType>"
        Return Reply(NS_FILESYN, "RecuperoInfoBackup", V("RecuperoInfoBackupResult", True), _
                     E("infoBackup", "<anyType xsi:type=""xsd:int"">" & XmlConvert.ToString(Elements(kept, "macro").Count) & "</anyType>", data))
    End Function

    ''' <summary>The kept backup the restore of t reads, loaded once.</summary>
    Private Function Letto(ByVal t As Transazione) As XmlDocument
        If t.Letto Is Nothing Then t.Letto = Leggi(t.Serial, t.Email)
        Return t.Letto
    End Function

    ''' <summary>The kept backup of (serial, email), or an empty one.</summary>
    Private Function Leggi(ByVal serial As String, ByVal email As String) As XmlDocument
        Dim doc As New XmlDocument()
        doc.PreserveWhitespace = True
        Dim file As String = Path.Combine(BackupFolder(serial, email), "backup.xml")
        If IO.File.Exists(file) Then
            ' From a stream: Load(String) would read the name as a URI and undo its %XX.
            Using input As FileStream = IO.File.OpenRead(file)
                doc.Load(input)
            End Using
        Else
            doc.AppendChild(doc.CreateElement("backup"))
        End If
        Return doc
    End Function

    ''' <summary>
    ''' The folder of (serial, email) in the backups folder: both parts joined by "_", every
    ''' character but letters, digits, ".", "@" and "-" written as %XX of its UTF-8 bytes, so two
    ''' pairs never share a folder ("" and "" give "_").
    ''' </summary>
    Private Function BackupFolder(ByVal serial As String, ByVal email As String) As String
        Return Path.Combine(m_backupsFolder, NomeSicuro(serial) & "_" & NomeSicuro(email))
    End Function

    Private Function NomeSicuro(ByVal s As String) As String
        Dim sb As New StringBuilder()
        For Each b As Byte In Encoding.UTF8.GetBytes(s)
            Dim c As Char = ChrW(b)
            If (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "0"c AndAlso c <= "9"c) OrElse c = "."c OrElse c = "@"c OrElse c = "-"c Then
                sb.Append(c)
            Else
                sb.Append("%"c).Append(b.ToString("X2"))
            End If
        Next
        Return sb.ToString()
    End Function

    Private Function IsBase64(ByVal s As String) As Boolean
        Try
            Convert.FromBase64String(s)
            Return True
        Catch ex As FormatException
            Return False
        End Try
    End Function

    ''' <summary>The first child element with this local name, or Nothing.</summary>
    Private Function Child(ByVal parent As XmlElement, ByVal name As String) As XmlElement
        Dim found As List(Of XmlElement) = Elements(parent, name)
        If found.Count = 0 Then Return Nothing
        Return found(0)
    End Function

    ''' <summary>The child elements with this local name (all of them for Nothing).</summary>
    Private Function Elements(ByVal parent As XmlElement, ByVal name As String) As List(Of XmlElement)
        Dim found As New List(Of XmlElement)
        If parent Is Nothing Then Return found
        For Each n As XmlNode In parent.ChildNodes
            If n.NodeType = XmlNodeType.Element AndAlso (name Is Nothing OrElse XmlConvert.DecodeName(n.LocalName) = name) Then found.Add(CType(n, XmlElement))
        Next
        Return found
    End Function

    ''' <summary>A refused RegistazioneResult: result not OK, no user, IDClienteSQL 0.</summary>
    Private Function Registrazione(ByVal name As String, ByVal description As String) As String
        Return E(name, V("result", REG_REFUSED), V("resultDescription", description), V("nome", ""), V("cognome", ""), _
                 V("username", ""), V("password", ""), V("email", ""), V("sfID", ""), V("sfIDAccount", ""), V("IDClienteSQL", 0))
    End Function

    ''' <summary>A ChacheAttivazione with result DataNotFound and nothing in it.</summary>
    Private Function Cache(ByVal name As String) As String
        Return E(name, V("result", CACHE_DATA_NOT_FOUND), V("resultDescription", "Dati non trovati"), V("CodiceLicenza", ""), _
                 V("PAK", ""), V("EmailRif", ""), V("Nome", ""), V("Cognome", ""), V("oldIDCli", 0), V("CambioCL", ""))
    End Function

    ''' <summary>
    ''' The name of the newest file in the updates folder named &lt;edition&gt;_&lt;version&gt;.&lt;ext&gt;
    ''' whose version is newer than current, or "". The edition must match exactly, so "Office"
    ''' does not take "Office_Vista_2.2.zip". An empty or unparsable current version makes every
    ''' version newer. Versions compare with missing parts as 0 (2.2 = 2.2.0).
    ''' </summary>
    Private Function NewestUpdate(ByVal edition As String, ByVal current As String) As String
        If Not Directory.Exists(m_updatesFolder) Then Return ""

        Dim currentVersion As Version = ParseVersion(If(current, "").Trim())
        Dim pattern As New Regex("^" & Regex.Escape(If(edition, "")) & "_(\d+(?:\.\d+){1,3})\.([A-Za-z][A-Za-z0-9]*)$")
        Dim best As Version = Nothing
        Dim bestName As String = ""

        For Each filePath As String In Directory.GetFiles(m_updatesFolder)
            Dim name As String = Path.GetFileName(filePath)
            Dim m As Match = pattern.Match(name)
            If Not m.Success Then Continue For
            Dim found As Version = ParseVersion(m.Groups(1).Value)
            If found Is Nothing Then Continue For
            If currentVersion IsNot Nothing AndAlso found <= currentVersion Then Continue For
            ' Equal versions (Office_2.2.zip, Office_2.2.0.exe): the ordinal first name, so the
            ' answer does not depend on the order the folder is listed in.
            If best Is Nothing OrElse found > best OrElse (found = best AndAlso String.CompareOrdinal(name, bestName) < 0) Then
                best = found
                bestName = name
            End If
        Next
        Return bestName
    End Function

    ''' <summary>A version with missing parts set to 0, or Nothing when s is not one.</summary>
    Private Function ParseVersion(ByVal s As String) As Version
        Dim parsed As Version = Nothing
        If Regex.IsMatch(s, "^\d+$") Then s &= ".0"
        If Not Version.TryParse(s, parsed) Then Return Nothing
        Return New Version(parsed.Major, parsed.Minor, Math.Max(parsed.Build, 0), Math.Max(parsed.Revision, 0))
    End Function

    ''' <summary>The text of the request parameter with this local name, or "".</summary>
    Private Function Arg(ByVal req As XmlElement, ByVal name As String) As String
        For Each child As XmlNode In req.ChildNodes
            If child.NodeType = XmlNodeType.Element AndAlso XmlConvert.DecodeName(child.LocalName) = name Then Return child.InnerText
        Next
        Return ""
    End Function

    ''' <summary>The "&lt;op&gt;Response" wrapper in the service namespace, around the parts.</summary>
    Private Function Reply(ByVal ns As String, ByVal operation As String, ByVal ParamArray parts() As String) As String
        Dim tag As String = XmlConvert.EncodeLocalName(operation & "Response")
        Return "<" & tag & " xmlns=""" & ns & """>" & String.Concat(parts) & "</" & tag & ">"
    End Function

    ''' <summary>An element holding other elements (a complex type).</summary>
    Private Function E(ByVal name As String, ByVal ParamArray children() As String) As String
        Dim tag As String = XmlConvert.EncodeLocalName(name)
        Return "<" & tag & ">" & String.Concat(children) & "</" & tag & ">"
    End Function

    ''' <summary>An element holding a simple value, written as XML Schema writes it.</summary>
    Private Function V(ByVal name As String, ByVal value As Object) As String
        Dim text As String
        If TypeOf value Is Boolean Then
            text = XmlConvert.ToString(CBool(value))
        ElseIf TypeOf value Is Integer Then
            text = XmlConvert.ToString(CInt(value))
        Else
            text = SecurityElement.Escape(CStr(value))
        End If
        Return E(name, text)
    End Function

    Private Function SoapEnvelope(ByVal content As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & _
               "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" & _
               "<soap:Body>" & content & "</soap:Body></soap:Envelope>"
    End Function

End Module
