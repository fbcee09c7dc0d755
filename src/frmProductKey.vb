' Activates a licence from a licence code and product key by querying a provisioning web service.
' Depending on the cached activation record, it registers a new user, reuses an existing one or
' takes over a licence code already used, then removes trial files and stores the session licence
' and email. The proxy ws is created in the Load handler and every button handler goes through it,
' so Load must run first. btnProcedi_Click drives Attivazione, which branches into CLJustUsed,
' EmailRifJustUsed, CaricaUtenza, RegistraUtenza and AttivaOrdine, each reporting success as a
' Boolean. Side paths resend the product key by email, request the licence code for an address, or
' delete the pending key file and move to the registration form, while ChiudiForm tells the
' Closing handler which closes were made by code.
Imports System.IO

Public Class frmProductKey

    ''' <summary>
    ''' Licence code and reference email from the two-argument constructor; Load copies them into
    ''' the text boxes only when both are non-empty.
    ''' </summary>
    Dim CodiceLicenza As String
    Dim EmailRif As String
    Private ws As ws_ProvisioningBelleno.Attivazione
    ''' <summary>
    ''' log4net logger named after this class; the handlers log their failures here and, in most
    ''' cases, do not rethrow.
    ''' </summary>
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Set to True just before each Me.Close() issued by code, so frmProductKey_Closing skips its
    ''' trial confirmation; it stays False for closes started by the user.
    ''' </summary>
    Dim ChiudiForm As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Only stores the known licence code and email; they reach the text boxes later, in
    ''' frmProductKey_Load.
    ''' </summary>
    Public Sub New(ByVal sCodiceLicenza As String, ByVal sEmailRif As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        CodiceLicenza = sCodiceLicenza
        EmailRif = sEmailRif

    End Sub

#Region "LOAD"

    Private Sub frmProductKey_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Icon = Belleno.main.icoForm

            ' The download button belongs to the credential-recovery panel, which starts hidden;
            ' lnkClick_LinkClicked switches the panels.
            btnDownloadCertificato.Enabled = False
            pnlNotRemember.Visible = True
            pnlRecuperaCredenziali.Visible = False

            'localize string
            Localize()

            ' Only when both values came through the constructor are they shown and Resend enabled
            ' at once; if either is empty both boxes are made editable and Resend waits for the
            ' TextChanged handlers. Assigning Text here also raises those handlers.
            If Not (CodiceLicenza <> "" AndAlso EmailRif <> "") Then
                txtCodiceLicenza.Enabled = True
                txtEmailRif.Enabled = True
                btnResend.Enabled = False
            Else
                txtCodiceLicenza.Text = CodiceLicenza
                txtEmailRif.Text = EmailRif
                btnResend.Enabled = True
            End If
            ' Forced off after the text assignments, so Procedi stays disabled until a product key
            ' is typed.
            btnProcedi.Enabled = False
            ' The callback is a process-wide ServicePointManager setting, so it decides
            ' certificate acceptance for every HTTPS request in the process, not only for this
            ' form's web service calls.
            Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf CPolicy20.ValidateCertificate
            ' Created last; if an earlier step throws, the catch only logs and ws stays Nothing
            ' for the handlers below.
            ws = New ws_ProvisioningBelleno.Attivazione
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " + ex.Message + ControlChars.NewLine + "Sorgente eccezione: " + ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "LOCALIZE"

    Sub Localize()
        Text = Belleno.main.frm_ProductKey_Title
        'Label
        lblCL.Text = Belleno.main.frm_Register_CL
        lblEmailRif.Text = Belleno.main.frm_Register_emailrif
        'button
        btnResend.Text = Belleno.main.frm_ProductKey_EmailResend
        btnProcedi.Text = Belleno.main.frm_ProductKey_Procedi
        'label
        lblInsPK.Text = Belleno.main.frm_ProductKey_Insert
        lblIntro.Text = Belleno.main.frm_ProductKey_Intro
        lblNotRemeber.Text = Belleno.main.frm_Attivazione_NotRememberNew
        lnkClick.Text = Belleno.main.frm_Attivazione_Click
        lblChangeEmail.Text = Belleno.main.frm_ProductKey_ChangeEmail
        btnReset.Text = Belleno.main.frm_ProductKey_Reset
    End Sub

#End Region

#Region "TEXTCHANGE"

    ''' <summary>
    ''' Resend needs both licence code and email, and this handler and txtEmailRif_TextChanged only
    ''' ever switch it on. Procedi depends only on product key and licence code, not on the email,
    ''' so the same rule is repeated in txtProductKey_TextChanged.
    ''' </summary>
    Private Sub txtCodiceLicenza_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCodiceLicenza.TextChanged
        If txtEmailRif.Text <> "" Then
            btnResend.Enabled = True
        End If

        If txtProductKey.Text <> "" And txtCodiceLicenza.Text <> "" Then
            btnProcedi.Enabled = True
        Else
            btnProcedi.Enabled = False
        End If
    End Sub

    Private Sub txtEmailRif_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEmailRif.TextChanged
        If txtCodiceLicenza.Text <> "" Then
            btnResend.Enabled = True
        End If
    End Sub

    Private Sub txtProductKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProductKey.TextChanged
        If txtProductKey.Text <> "" And txtCodiceLicenza.Text <> "" Then
            btnProcedi.Enabled = True
        Else
            btnProcedi.Enabled = False
        End If
    End Sub

#End Region

#Region "BUTTONS"

    Private Sub btnResend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResend.Click
        Try

            ' The cache is found by licence code and email; on OK the PAK, name and surname come
            ' from the server record, and the mail goes to the address stored in the cache.
            Dim cache As ws_ProvisioningBelleno.ChacheAttivazione = ws.LoadChacheCLEmail(txtCodiceLicenza.Text, txtEmailRif.Text)

            Select Case cache.result
                Case ws.ResultCache.OK
                    ' idPartner is a shared value written here and read later by RegistraUtenza,
                    ' AttivaOrdine and btnDownloadCertificato_Click; which of the two numbers is
                    ' used depends only on an exact match of strProductName.
                    Select Case strProductName
                        Case "Belleno"
                            idPartner = 5243
                        Case Else
                            idPartner = 5755
                    End Select

                    Dim bInvioOK As Boolean = ws.SendEmailPAK(cache.EmailRif, cache.PAK, txtCodiceLicenza.Text, cache.Nome, cache.Cognome, idPartner, CLocalizzazione.RecuperaCodiceLingua(configMnk.CurrentLanguage), strProductName)
                    If bInvioOK Then
                        MessageBox.Show(frm_ProductKey_mailSend, strProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        log.Error("btnResend_Click : Si è verificato un errore nell'invio della mail")
                        MessageBox.Show(frm_Register_emailNotSend, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                Case ws.ResultCache.DataNotFound
                    log.Error("btnResend_Click : " & cache.resultDescription)
                    MessageBox.Show(frm_ProductKey_DataNotFound, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)

                Case Else
                    log.Error("btnResend_Click : " & cache.resultDescription)
                    ' For any other result the server's own description becomes the message text.
                    MessageBox.Show(cache.resultDescription, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Select

        Catch ex As Exception
            log.Error("btnResend_Click : " & ex.ToString)
            ' The full exception text, stack trace included, is appended to the message shown to
            ' the user.
            MessageBox.Show(frm_Register_emailNotSend & " " & ex.ToString, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnProcedi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProcedi.Click
        Try
            ' Here the cache is found by licence code and product key rather than by email; the
            ' email used afterwards comes from the cache.
            Dim cache As ws_ProvisioningBelleno.ChacheAttivazione = ws.LoadChacheCLPAK(txtCodiceLicenza.Text, txtProductKey.Text)
            Select Case cache.result
                Case ws.ResultCache.OK
                    ' When Attivazione returns False the form still closes below, but DialogResult
                    ' is not set to OK.
                    If Attivazione(cache) Then

                        ' The trial backup and deletion run only when the current certificate
                        ' object reports Founded.
                        If mnkCertificato.Founded Then
                            'BACKUP TRIAL
                            Dim pathMacro As String = Application.StartupPath & "\macros\" & mnkCertificato.NomeLPM

                            Dim macroboss As New CBackupRestore(pathMacro)
                            Dim resSalva As New CBackupRestore.RESULT
                            ' resSalva is not inspected, so the trial certificate below is deleted
                            ' whatever the backup returned.
                            resSalva = macroboss.BackupTrial
                            macroboss = Nothing

                            'cancellazione TRIAL CERTIFICATE
                            Dim pathFiledaCanc As String = Application.StartupPath
                            ' Only one trial certificate is deleted, and bellenoTrial.dat wins
                            ' over mneAlririo.dat. If neither exists the path stays the startup
                            ' folder, which File.Exists reports as false, so nothing is deleted.
                            If File.Exists(pathFiledaCanc & "\bellenoTrial.dat") Then
                                pathFiledaCanc = pathFiledaCanc & "\bellenoTrial.dat"
                            ElseIf File.Exists(pathFiledaCanc & "\mneAlririo.dat") Then
                                pathFiledaCanc = pathFiledaCanc & "\mneAlririo.dat"
                            End If
                            If File.Exists(pathFiledaCanc) Then
                                File.Delete(pathFiledaCanc)
                            End If
                        End If

                        ' The address from the server cache overwrites the typed one before it is
                        ' stored in main.SessionEmail.
                        txtEmailRif.Text = cache.EmailRif
                        main.isProdActivation = True
                        ' Replacing the shared certificate object discards the certificate state
                        ' held in memory before activation.
                        mnkCertificato = New Belleno.Security.Certificato
                        ' A relative path, resolved against the current working directory rather
                        ' than Application.StartupPath; File.Delete does nothing when the file is
                        ' absent.
                        File.Delete("pka.mnk")
                        main.SessionCL = txtCodiceLicenza.Text
                        main.SessionEmail = txtEmailRif.Text
                        DialogResult = DialogResult.OK
                    End If
                    ' Runs for every OK cache result, whether activation succeeded or not, so the
                    ' Closing prompt is skipped in both cases.
                    ChiudiForm = True
                    Me.Close()

                Case ws.ResultCache.DataNotFound
                    log.Error("btnProcedi_Click : " & cache.resultDescription)
                    MessageBox.Show(frm_ProductKey_DataNotFound, frm_ProfiloPersonale_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)

                Case Else
                    log.Error("btnProcedi_Click : " & cache.resultDescription)
                    MessageBox.Show(cache.resultDescription, "", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Select
        Catch ex As Exception
            ' Exceptions are only logged; no message is shown and the form stays open.
            log.Error("btnProcedi_Click : " & ex.ToString)
        End Try
    End Sub

#End Region

#Region "ATTIVAZIONE"

    ''' <summary>
    ''' Chooses one of three paths: a non-zero oldIDCli sends the case to CLJustUsed; otherwise a
    ''' non-empty CambioCL means a licence change for an existing user; otherwise a new user is
    ''' registered. UserReg is filled by CaricaUtenza or RegistraUtenza, and its IDClienteSQL is
    ''' then read by AttivaOrdine.
    ''' </summary>
    Function Attivazione(ByVal chache As ws_ProvisioningBelleno.ChacheAttivazione) As Boolean

        Dim UserReg As New ws_ProvisioningBelleno.RegistazioneResult
        'verifica se la cache è già stata usata
        If chache.oldIDCli <> 0 Then
            Return CLJustUsed(chache)
        Else
            'verificare se è un cambio CL o nuova CL
            'al'interno della chache se è un cambio non è null il campo CambioCL
            'in quel campo sono presente gli id delle cl una volta attiva che devono essere resettate
            Dim strCambioCL As String = ""
            If Not IsNothing(chache.CambioCL) Then
                ' Commas are removed only for the emptiness test: "12,34" becomes "1234" and takes
                ' the change path, while "," becomes "" and is handled as a new registration. The
                ' unstripped CambioCL is split later in EmailRifJustUsed.
                strCambioCL = chache.CambioCL.Replace(",", "")
            End If

            If strCambioCL <> "" Then
                ' Each step must succeed in order: load the existing user by email, let the user
                ' reset the old licence codes, then activate; the first failure returns False.
                If CaricaUtenza(chache.EmailRif, UserReg) Then
                    If EmailRifJustUsed(chache) Then
                        If AttivaOrdine(chache, UserReg) Then
                            'attivato
                            Return True
                        End If
                    End If
                End If
                Return False

            Else
                'registro utenza
                If RegistraUtenza(chache, UserReg) Then
                    If AttivaOrdine(chache, UserReg) Then
                        'attivato
                        Return True
                    End If
                End If
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks whether to take over a licence code already used; No returns False with no server call.
    ''' On Yes the old client's email is compared with the cache email: the same user gets the order
    ''' reset without an email, while a different user first has the old client record overwritten
    ''' with the cache name, surname and email and then the reset carries the new email.
    ''' CompletAttivazione runs only after every earlier step succeeded, and its value is returned.
    ''' </summary>
    Function CLJustUsed(ByVal chache As ws_ProvisioningBelleno.ChacheAttivazione) As Boolean

        Dim rise As Boolean
        Dim result As Boolean

        Dim dr As DialogResult = MessageBox.Show(frm_Register_CLusato, frm_Register_CLusato_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

        If dr = DialogResult.Yes Then
            'la cache era trasferita
            If ws.getEmailRIF(chache.oldIDCli) = chache.EmailRif Then
                'è uno stesso utente che vuole lavorare su stesso pc
                rise = resetOrdine(chache.CodiceLicenza)
                If rise Then
                    result = ws.CompletAttivazione(chache.CodiceLicenza, chache.PAK)
                End If

            Else
                'la cache era trasferita ad un altro utente
                rise = UpdateUtenza(chache)
                If rise Then
                    rise = resetOrdine(chache.CodiceLicenza, chache.EmailRif)
                    If rise Then
                        result = ws.CompletAttivazione(chache.CodiceLicenza, chache.PAK)
                    End If
                Else
                    log.Error("CLJustUsed : " & "Errore in fase di update utenza")
                    ' Shown as fixed text rather than a localized resource string.
                    MessageBox.Show("Errore in fase di update utenza", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    'Errore in fase di update utenza
                    result = False
                End If
            End If
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' True only when the user answers Yes and every reset succeeds; No returns False at once. A
    ''' failed reset sets the result to False, but the loop goes on resetting the remaining codes.
    ''' An exception is only logged, and the value reached so far is returned.
    ''' </summary>
    Function EmailRifJustUsed(ByVal chache As ws_ProvisioningBelleno.ChacheAttivazione) As Boolean
        Dim result As Boolean
        Try
            result = True

            'è stato già venutto da quell'utente, quindi chiedere se vuole tenere le vecchie CL e quindi resettarle
            Dim dr As DialogResult = MessageBox.Show(frm_register_EmailUsed, frm_register_EmailUsed_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If dr = DialogResult.Yes Then
                ' Split keeps empty items: "12,34," yields three items, the last an empty string,
                ' and each one is passed to resetOrdine.
                Dim arrOldCL() As String = chache.CambioCL.Split(","c)
                For i As Integer = 0 To arrOldCL.Length - 1
                    ' The second argument here is a note built from fixed text plus the email, not
                    ' the bare email.
                    If Not resetOrdine(arrOldCL(i), "mod by Attivazione " + chache.EmailRif) Then result = False
                Next
            Else
                Return False
            End If
        Catch ex As Exception
            log.Error("EmailRifJustUsed : " & ex.ToString)

        End Try
        Return result
    End Function

    Private Function UpdateUtenza(ByVal cache As ws_ProvisioningBelleno.ChacheAttivazione) As Boolean
        Try
            ' The web result is converted with CBool; an exception yields False.
            UpdateUtenza = CBool(ws.AggiornaUtenza(cache.oldIDCli, cache.Nome, cache.Cognome, cache.EmailRif))
        Catch ex As Exception
            log.Error("UpdateUtenza : " & ex.ToString)
            UpdateUtenza = False
        End Try
    End Function

    ''' <summary>
    ''' Registers a new user with name, surname and email from the cache plus the shared idPartner,
    ''' prefissoLogin and strLabelCompany. resultReg is assigned only on OK, so on failure the
    ''' caller's object is left as it was and the server description is shown in a plain message
    ''' box.
    ''' </summary>
    Private Function RegistraUtenza(ByVal chache As ws_ProvisioningBelleno.ChacheAttivazione, ByRef resultReg As ws_ProvisioningBelleno.RegistazioneResult) As Boolean
        Try
            Dim result As ws_ProvisioningBelleno.RegistazioneResult
            result = ws.RegistraAnagrafica(chache.Nome, chache.Cognome, chache.EmailRif, idPartner, prefissoLogin, strLabelCompany)
            Select Case result.result
                Case ws.ResultReg.OK
                    resultReg = result
                    Return True
                Case Else
                    log.Error("RegistraUtenza : " & result.resultDescription)
                    MessageBox.Show(result.resultDescription)
                    Return False
            End Select

        Catch ex As Exception
            log.Error("RegistraUtenza : " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same contract as RegistraUtenza, but fetches the record already stored for the email instead
    ''' of creating one.
    ''' </summary>
    Private Function CaricaUtenza(ByVal emailrif As String, ByRef resultReg As ws_ProvisioningBelleno.RegistazioneResult) As Boolean
        Try
            Dim result As ws_ProvisioningBelleno.RegistazioneResult
            result = ws.RecuperaAnagrafica(emailrif)
            Select Case result.result
                Case ws.ResultReg.OK
                    resultReg = result
                    Return True
                Case Else
                    log.Error("CaricaUtenza : " & result.resultDescription)
                    MessageBox.Show(result.resultDescription)
                    Return False
            End Select

        Catch ex As Exception
            log.Error("CaricaUtenza : " & ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only an OK result from AttivaCodice leads to CompletAttivazione, whose value is returned;
    ''' any other result leaves the Try without a Return, so the function yields the Boolean default
    ''' False. The fixed 14 is passed through unchanged.
    ''' </summary>
    Function AttivaOrdine(ByVal chache As ws_ProvisioningBelleno.ChacheAttivazione, ByRef UserReg As ws_ProvisioningBelleno.RegistazioneResult) As Boolean

        Try
            Dim result As Integer = ws.AttivaCodice(chache.CodiceLicenza, UserReg.IDClienteSQL, idPartner, chache.EmailRif, 14)
            If result = ResultAttiva.OK Then
                Return ws.CompletAttivazione(chache.CodiceLicenza, chache.PAK)
            End If
        Catch ex As Exception
            log.Error("AttivaOrdine : " & ex.ToString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' When emailRIf is omitted an empty string is sent; exceptions yield False.
    ''' </summary>
    Function resetOrdine(ByVal cl As String, Optional ByVal emailRIf As String = "") As Boolean
        Try
            resetOrdine = ws.ResetOrdine(cl, emailRIf)
        Catch ex As Exception
            log.Error("resetOrdine : " & ex.ToString)
            Return False
        End Try
    End Function

#End Region

#Region "AREA CLIENTE"

    ''' <summary>
    ''' Switches to the credential-recovery panel, disabling the licence, email and key boxes and
    ''' hiding Procedi; only a CLNOTfound result in btnDownloadCertificato_Click restores them.
    ''' </summary>
    Private Sub lnkClick_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClick.LinkClicked
        pnlRecuperaCredenziali.Visible = True
        pnlNotRemember.Visible = False
        txtEmailRif.Enabled = False
        txtCodiceLicenza.Enabled = False
        txtProductKey.Enabled = False
        btnDownloadCertificato.Enabled = True
        btnDownloadCertificato.Visible = True
        btnProcedi.Visible = False
        btnProcedi.Enabled = False

        btnDownloadCertificato.Text = frm_Attivazione_Send
        lblEmail.Text = frm_Attivazione_Email
    End Sub

    Private Sub btnDownloadCertificato_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadCertificato.Click
        ' An empty address does nothing and shows no message.
        If txtEmail.Text <> "" Then
            Dim thrwaiting As Threading.Thread
            Dim msgBox As New CBelleno.ThreadCustomMessage(frm_Agent_WaitRequest, False)
            ' The waiting message runs on its own thread so it stays visible while the web call
            ' blocks the UI thread; each handled result aborts it before the outcome is shown.
            thrwaiting = New Threading.Thread(AddressOf msgBox.ThreadProc)
            thrwaiting.Name = "CustomMsg"
            thrwaiting.Start()
            ' A call that throws, e.g. with the server out of reach, counts as an unexpected error.
            Dim recupera As Integer
            Try
                ' idPartner is sent as text through CStr.
                recupera = ws.InviaCLfromChache(txtEmail.Text, CLocalizzazione.RecuperaCodiceLingua(configMnk.CurrentLanguage), CStr(idPartner), strProductName)
            Catch ex As Exception
                recupera = ws.EmailCL.ErroreImprevisto
            End Try

            Select Case recupera
                Case ws.EmailCL.Errore
                    ' Utente non esistente nel DB
                    thrwaiting.Abort()
                    Dim msgBoxUsNoFound As New CBelleno.ThreadCustomMessage(frm_Agent_WrongAddress, True)
                    Dim thrmsgUsNoFound As New Threading.Thread(AddressOf msgBoxUsNoFound.ThreadProc)
                    thrmsgUsNoFound.Start()
                    ' Join blocks the UI thread until the user closes the result message.
                    thrmsgUsNoFound.Join()
                Case ws.EmailCL.ErroreImprevisto
                    ' Eccezione non gestita 
                    log.Error("Attivazione.RecuperaCredenziali - eccezione non gestita")
                    thrwaiting.Abort()
                    Dim msgEx As New CBelleno.ThreadCustomMessage(frm_CryptFile_Problem, True)
                    Dim thrmsgEx As New Threading.Thread(AddressOf msgEx.ThreadProc)
                    thrmsgEx.Start()
                    thrmsgEx.Join()
                ' This case shows the sent confirmation with the address appended and returns the
                ' form to the main entry panel, re-enabling Procedi even if no key has been typed.
                Case ws.EmailCL.CLNOTfound
                    thrwaiting.Abort()
                    Dim msg As New CBelleno.ThreadCustomMessage(frm_Agent_Email_SendedNew & txtEmail.Text, True)
                    Dim thrmsg As New Threading.Thread(AddressOf msg.ThreadProc)
                    thrmsg.Start()
                    thrmsg.Join()

                    btnDownloadCertificato.Visible = False
                    btnDownloadCertificato.Enabled = False
                    pnlNotRemember.Visible = True
                    pnlRecuperaCredenziali.Visible = False
                    txtEmailRif.Enabled = True
                    txtCodiceLicenza.Enabled = True
                    txtProductKey.Enabled = True
                    btnProcedi.Visible = True
                    btnProcedi.Enabled = True
            End Select
        End If
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' The key file password is derived from the current PIN through the certificate; a return
        ' of 0 from DecFileInString counts as success, and the text before the first '|' is taken
        ' as the cache client id to delete on the server.
        Dim strPassword As String = mnkCertificato.EncryptedKey(myCPin.PIN)
        Dim fileContent As String = Nothing
        If Belleno.Cryptography.Utility.DecFileInString(fileContent, "pka.mnk", strPassword) = 0 Then
            'decifrato il file
            Dim arrFileContent() As String = fileContent.Split("|"c)
            Dim IDCliCache As String = arrFileContent(0)
            ws.DELChacheEmail(IDCliCache)
        End If
        ' The file is deleted whether or not decryption succeeded.
        File.Delete("pka.mnk")
        Dim frmreg As New frmRegister
        ' This form stays hidden while frmRegister runs modally, then closes with ChiudiForm set
        ' so the trial confirmation does not appear.
        Me.Hide()
        frmreg.ShowDialog()
        frmreg.Dispose()
        ChiudiForm = True
        Me.Close()
    End Sub

    Private Sub frmProductKey_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The prompt appears only for a TRIAL certificate and when the form was not closed by
        ' code. Answering No cancels the close. "[Belleno]" in the message is replaced with the
        ' product name.
        If Not ChiudiForm AndAlso mnkCertificato.VersioneBelleno = Belleno.Security.Certificato.VERSIONE_BELLENO.TRIAL Then
            Dim res As DialogResult
            res = MessageBox.Show(frm_Register_AttivazioneInterrotta.Replace("[Belleno]", strProductName), strProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If res = DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

End Class
