' Sets up and runs the agent form, which starts hidden and is reached through its icon's context
' menu. InizializzaComponenti builds the timers, the hotkey collection and the hook helper, then
' finishes configuration and closes the agent if that fails. Attivazione reads a PIN-protected
' local file to choose between a product-key dialog and an activation dialog. Both paths go
' through EnrollCert, which runs enrollment while a waiting dialog runs on its own thread, then
' turns the result code into a message. The menu handlers start forced recording or forced login
' through the hook helper, toggle the toolbar, and run PIN-gated backup and restore; WndProc
' re-raises hotkey messages as HotKeyPressed events.
Imports Belleno.Sistema
Imports Belleno.Security
Imports Belleno.Cryptography
Imports System.Drawing.Text
Imports log4net
Imports System.Threading
Imports Belleno.Security.Feitian
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Microsoft.Win32
Imports System.Net
Imports System.Web

Partial Public Class CBelleno
    Inherits System.Windows.Forms.Form


    'Variabili globali

    Public Property PlayIsEnded() As Boolean
        Get
            Return m_playIsEnded
        End Get
        Set(ByVal value As Boolean)
            ' Can be set from outside the class; InizializzaComponenti resets it to False once
            ' configuration has completed.
            m_playIsEnded = value
        End Set
    End Property

    Public ReadOnly Property StatoWindowsLogin() As STATO_WINDOWS_LOGIN
        Get
            Return m_statoWindowsLogin
        End Get
    End Property

    Public ReadOnly Property PathMacro() As String
        Get
            ' The same folder path is passed to CBackupRestore by the backup and restore menu
            ' handlers below.
            Return m_macroPath
        End Get
    End Property


#Region "Override methods"
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        ' The collection is cleared before base close processing, so WndProc has no entries left
        ' to match once the form is closed.
        m_hotKeys.Clear()
        MyBase.OnClosed(e)
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' On Error Resume Next makes an error anywhere in the handler continue with the next
        ' statement, so no error leaves the window procedure.
        On Error Resume Next
        ' WM_HOTKEY messages are handled here and never passed to the base WndProc; all other
        ' messages take the Else branch.
        If m.Msg = WM_HOTKEY Then
            Dim ikeyNumber As Integer = m.WParam.ToInt32
            Dim hk As HotKey
            ' vedo se è già presente
            Select Case ikeyNumber
                ' The Select has only Case Else, so every hotkey identifier takes the same path.
                Case Else
                    For Each hk In m_hotKeys
                        ' Each entry whose AtomId equals WParam raises its own event, so two
                        ' entries with the same id would both fire.
                        If hk.AtomId.Equals(m.WParam) Then
                            Dim e As HotKeyPressedEventArgs = New HotKeyPressedEventArgs(hk)
                            RaiseEvent HotKeyPressed(Me, e)
                        End If
                    Next
            End Select
        Else
            MyBase.WndProc(m)
        End If
    End Sub
#End Region


    '
    ' Inizializzazione
    '
    Private Sub InizializzaComponenti()
        Try
            'Inizializza Menu di contesto
            InitContextMenu()

            ' Only some timers get an interval here; m_timerActiveMonitor and m_timerCheckProc
            ' keep the Windows Forms default of 100 ms unless it is set elsewhere.
            m_timerActiveMonitor = New System.Windows.Forms.Timer()
            m_timerCheckProc = New Windows.Forms.Timer()
            m_timerForzatura = New Windows.Forms.Timer()
            ' Windows Forms timer intervals are in milliseconds: 2 ms here, 1000 ms for live
            ' update and 500 ms for flash; the recording abort and warning delays come from
            ' constants.
            m_timerForzatura.Interval = 2
            m_timerLiveUpdate = New Windows.Forms.Timer()
            m_timerLiveUpdate.Interval = 1000
            m_timerRecAbort = New Windows.Forms.Timer()
            m_timerRecAbort.Interval = DEFAULT_REC_ABORT_TIMEOUT
            m_timerRecWarning = New Windows.Forms.Timer()
            m_timerRecWarning.Interval = DEFAULT_REC_WARNING_TIMEOUT
            m_timerFlash = New Windows.Forms.Timer()
            m_timerFlash.Interval = 500

            m_hotKeys = New HotKeyCollection(Me)
            RecPlay1 = New RecPlay
            ' The form starts minimized, invisible and out of the taskbar, and the icon gets its
            ' context menu a few lines below.
            Me.WindowState = FormWindowState.Minimized
            Me.Icon = main.icoForm
            Me.ShowInTaskbar = False
            Me.Visible = False
            Me.SetTopLevel(False)
            m_mnkIcon.ContextMenu = m_mnkContextMenu
            m_mnkState = False
            m_timerState = False
            m_showingDB = False
            m_bAlreadyAbsent = False
            m_bAlreadyWrong = False
            m_tokenIsPresent = False
            m_Hook = New HookMessagesHelper
            m_forzatura = TIPO_FORZATURA.NESSUNA
            ' A failed configuration closes the agent with APP_ERR_INIT.
            If Not CompletamentoConfigurazione() Then
                CloseMe(APP_ERR_CODE.APP_ERR_INIT)
            End If
            m_playIsEnded = False
        Catch ex As Exception
            ' Any exception is logged with its stack trace and swallowed, so the caller gets no
            ' signal when initialization stops partway.
            log.Error("#1# Catturata Eccezione: " & ex.Message & Chr(13) & Chr(10) & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    '
    'Verifica Requisiti software
    '
    Private Function VerificaRequisiti() As Integer
        ' Returns -2 when the token driver check fails; otherwise the function ends without a
        ' Return and yields the Integer default 0.
        If Not TokenEPass1K.CheckDriverInstalled Then
            Return -2
        End If
    End Function

    '
    ' Check servizio smartcard
    '
    Private Function CheckServizioSmartcard() As Boolean
        Try
            Dim reg As RegistryKey
            ' Opens the smart card service's registry key read-only; a missing key leaves reg
            ' Nothing and the function returns its default, False.
            reg = Registry.LocalMachine.OpenSubKey("SYSTEM\ControlSet001\Services\SCardSvr\", False)
            If Not reg Is Nothing Then
                Dim ObjectName As String
                ObjectName = reg.GetValue("ObjectName")
                ' On Windows 2000 the LocalSystem account is also accepted; every version accepts
                ' LocalService. Either way the Start value must be 2, the Windows service start
                ' type for automatic start.
                If (Sistema.Utility.VersioneWindows.IndexOf("Windows 2000") > -1) Then
                    ' Replace collapses doubled backslashes and ToUpper makes the compare
                    ' case-insensitive. If the ObjectName value is absent, this call throws, the
                    ' catch logs it and the function returns False.
                    If (ObjectName.Replace("\\", "\").ToUpper.Equals("NT AUTHORITY\LOCALSYSTEM")) Then
                        Dim iStart As Integer = reg.GetValue("Start")
                        If (iStart = 2) Then
                            Return True
                        End If
                    End If
                End If
                If (ObjectName.Replace("\\", "\").ToUpper.Equals("NT AUTHORITY\LOCALSERVICE")) Then
                    Dim iStart As Integer = reg.GetValue("Start")
                    If (iStart = 2) Then
                        Return True
                    End If
                End If
            End If
        Catch ex As Exception
            log.Error("#4# Catturata eccezione: " & ex.Message & Chr(13) & Chr(10) & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function


    '
    ' Attivazione 
    '
    Private Sub Attivazione()
        Try
            ' ServicePointManager's callback is process-wide, so it governs every later HTTPS
            ' request in the process, not only the provisioning service.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf CPolicy20.ValidateCertificate)

            Dim frm_provisioning As New ws_ProvisioningBelleno.Attivazione
            Dim EncodeFileContent As String = ""
            ' Decrypts pka.mnk with the key that main.mnkCertificato.EncryptedKey returns for the
            ' current PIN. A result of 0 leads to the product-key dialog; any other value leads to
            ' the activation dialog.
            If Cryptography.Utility.DecFileInString(EncodeFileContent, "pka.mnk", main.mnkCertificato.EncryptedKey(myCPin.PIN)) = 0 Then

                Dim frm As New frmProductKey
                Me.Hide()
                If frm.ShowDialog = DialogResult.OK Then
                    Dim frmAttivazione As New CAttivazione
                    ' User carries the license code and Password the reference email. The
                    ' provisioning call below takes the email first, just as the other branches
                    ' pass frm.Password before frm.User.
                    frmAttivazione.User = frm.txtCodiceLicenza.Text
                    frmAttivazione.Password = frm.txtEmailRif.Text
                    ' The completion notice is sent only for results 0 and 2; EnrollCert has
                    ' already shown any message for the result.
                    Select Case EnrollCert(frmAttivazione)
                        Case 0, 2
                            frm_provisioning.InviaAttivazioneCompleta(frm.txtEmailRif.Text, frm.txtCodiceLicenza.Text, CLocalizzazione.RecuperaCodiceLingua(main.configMnk.CurrentLanguage), main.idPartner, main.strProductName)
                            frm_provisioning.Dispose()
                            frm_provisioning = Nothing
                    End Select
                    frmAttivazione = Nothing
                End If
            Else

                Dim frm As CAttivazione
                Dim fAttiva As New frmAttivazioneNew
                ' OrElse short-circuits: when isProdActivation is set, the dialog is never shown
                ' and the block runs directly.
                If main.isProdActivation OrElse fAttiva.ShowDialog = DialogResult.OK Then
                    frm = New CAttivazione
                    ' Three cases, chosen by what is available: both credentials from the dialog,
                    ' the production session values, or only an email for credential recovery.
                    If fAttiva.User <> "" AndAlso fAttiva.Password <> "" Then
                        frm.User = fAttiva.User
                        frm.Password = fAttiva.Password
                        fAttiva.Dispose()
                        Dim result As Integer = EnrollCert(frm)
                        Select Case result
                            ' Only these two results send the completion notice in this path.
                            Case APP_ERR_CODE.APP_ERR_RECORD_FOUND, APP_ERR_CODE.APP_ERR_CERT_ORG_INSERTED
                                frm_provisioning.InviaAttivazioneCompleta(frm.Password, frm.User, CLocalizzazione.RecuperaCodiceLingua(main.configMnk.CurrentLanguage), main.idPartner, main.strProductName)
                                frm_provisioning.Dispose()
                                frm_provisioning = Nothing
                            Case APP_ERR_CODE.APP_ERR_ACTIVE
                                ' For a non-trial certificate, the registration form opens
                                ' prefilled with the same license code and email, both fields
                                ' locked.
                                If Not main.mnkCertificato.VersioneBelleno = Security.Certificato.VERSIONE_BELLENO.TRIAL Then
                                    Dim frmReg As New frmRegister
                                    frmReg.txtCodiceLicenza.Text = frm.User
                                    frmReg.txtEmailRif.Text = frm.Password
                                    frmReg.txtCodiceLicenza.Enabled = False
                                    frmReg.txtEmailRif.Enabled = False
                                    frmReg.ShowDialog()
                                End If
                        End Select
                        frm = Nothing
                    ElseIf main.isProdActivation Then
                        ' Production activation takes its credentials from the session values
                        ' instead of the dialog.
                        frm.User = main.SessionCL
                        frm.Password = main.SessionEmail
                        fAttiva.Dispose()
                        Select Case EnrollCert(frm)
                            Case 0, 2
                                frm_provisioning.InviaAttivazioneCompleta(frm.Password, frm.User, CLocalizzazione.RecuperaCodiceLingua(main.configMnk.CurrentLanguage), main.idPartner, main.strProductName)
                                frm_provisioning.Dispose()
                                frm_provisioning = Nothing
                        End Select
                        frm = Nothing

                    ElseIf fAttiva.Email <> "" Then
                        frm.Email = fAttiva.Email
                        fAttiva.Dispose()
                        ' A wait message runs on its own thread while RecuperaCredenziali blocks
                        ' this one. Each handled outcome aborts it and shows the result on a new
                        ' thread, and Join waits here until that thread ends.
                        Dim thCustomMsg As New ThreadCustomMessage(main.frm_Agent_WaitRequest, False)
                        Dim thMsg As New Thread(AddressOf thCustomMsg.ThreadProc)
                        thMsg.Name = "CustomMsg"
                        thMsg.Start()

                        ' Results 0, 1 and 2 choose the wrong-address, file-problem and email-sent
                        ' messages; the last one appends the address.
                        Select Case frm.RecuperaCredenziali
                            Case 0
                                thMsg.Abort()
                                thCustomMsg = New ThreadCustomMessage(main.frm_Agent_WrongAddress, True)
                                thMsg = New Thread(AddressOf thCustomMsg.ThreadProc)
                                thMsg.Start()
                                thMsg.Join()

                            Case 1
                                log.Error("Attivazione.RecuperaCredenziali - eccezione non gestita")
                                thMsg.Abort()
                                thCustomMsg = New ThreadCustomMessage(main.frm_CryptFile_Problem, True)
                                thMsg = New Thread(AddressOf thCustomMsg.ThreadProc)
                                thMsg.Start()
                                thMsg.Join()
                            Case 2
                                thMsg.Abort()
                                thCustomMsg = New ThreadCustomMessage(main.frm_Agent_Email_SendedNew & " " & frm.Email, True)
                                thMsg = New Thread(AddressOf thCustomMsg.ThreadProc)
                                thMsg.Start()
                                thMsg.Join()
                        End Select
                        ' Every email-recovery path ends by closing the agent with APP_ERR_OK,
                        ' whatever the recovery result.
                        CloseMe(APP_ERR_CODE.APP_ERR_OK)
                    End If

                Else
                    ' Cancelling the activation dialog also closes the agent with APP_ERR_OK.
                    CloseMe(APP_ERR_CODE.APP_ERR_OK)
                End If
            End If
        Catch ex As Exception
            ' Any exception in the activation flow is logged, reported with the generic restore
            ' error text, and closes the agent with APP_ERR_UNKNOWN.
            log.Error("#7# Catturata eccezione: " & ex.Message & Chr(13) & Chr(10) & "Sorgente eccezione: " & ex.StackTrace)
            MsgBox(frm_restore_msg_err_70)
            CloseMe(APP_ERR_CODE.APP_ERR_UNKNOWN)
        End Try
    End Sub

    ''' <summary>
    ''' L'attesa durante l'attivazione: frmWaiting sul thread che la avvia, finché EnrollCert non
    ''' interrompe il thread.
    ''' </summary>
    Private Sub StartWaiting()
        ' ShowDialog runs a modal message loop on this worker thread, so the waiting form keeps
        ' painting while the caller's thread is busy.
        Dim frm As New frmWaiting(frm_Waiting_Description)
        frm.ShowDialog()
    End Sub

    Private Function EnrollCert(ByVal nuovaAttivazione As CAttivazione) As Integer
        'VISUALIZZA MESSAGGIO DI WAIT
        Dim thWaiting As New Thread(AddressOf StartWaiting)
        thWaiting.Name = "Waiting"
        ' The waiting thread starts first, so its dialog is up while Attiva runs synchronously on
        ' the calling thread; Abort ends it once Attiva returns.
        thWaiting.Start()
        Dim nResult As Integer = nuovaAttivazione.Attiva
        thWaiting.Abort()
        ' The return value is set before any message appears, so the dialogs below never change
        ' what the caller receives.
        EnrollCert = nResult

        Select Case nResult
            Case APP_ERR_CODE.APP_ERR_NET
                Dim szMSG As String = main.frm_Agent_msg_Attivazione_ErrorNumber
                ' The error number shown is the code times -10; for example, a code of -7 shows
                ' 70.
                szMSG = szMSG & ((nResult * -10)).ToString & ")."
                ' The bracketed placeholder in the localized text is replaced with
                ' main.strProductName.
                szMSG = szMSG & Chr(13) & Chr(10) & main.frm_Agent_msg_Attivazione_Error170.Replace("[Belleno]", main.strProductName)
                MsgBox(szMSG)


            ' These codes share one generic message that asks the user to contact support,
            ' followed by the scaled code.
            Case APP_ERR_CODE.APP_ERR_INIT, APP_ERR_CODE.APP_ERR_ENROLL_CERT, APP_ERR_CODE.APP_ERR_VERIFY_CERT, APP_ERR_CODE.APP_ERR_VERIFY_PIN, APP_ERR_CODE.APP_ERR_ENCRYPT, APP_ERR_CODE.APP_ERR_DECRYPT, APP_ERR_CODE.APP_ERR_DB_GENERIC, APP_ERR_CODE.APP_ERR_REC_AND_PLAY, APP_ERR_CODE.APP_ERR_CERT_NO_POLICY, APP_ERR_CODE.APP_ERR_WS
                Dim szMSG As String = main.frm_Agent_msg_Attivazione_Error
                szMSG = szMSG & Chr(13) & Chr(10) & main.frm_Agent_msg_Attivazione_Contact
                'TUTTI GLI ERRORI NON CONTEMPLATI MOSTRANO IL MESSAGGIO DI CONTATTARE ASSISTENZA
                szMSG = szMSG & "( " & main.frm_Agent_msg_Attivazione_NumberException & (nResult * -10).ToString & ")"
                MsgBox(szMSG)

            ' A missing record and an import failure both show the data-not-found text.
            Case APP_ERR_CODE.APP_ERR_RECORD_NOT_FOUND, APP_ERR_CODE.APP_ERR_IMPORT
                Dim szMSG As String = main.frm_ProductKey_DataNotFound
                szMSG = szMSG & "( " & main.frm_Agent_msg_Attivazione_NumberException & (nResult * -10).ToString & ")"
                MsgBox(szMSG)
            Case APP_ERR_CODE.APP_ERR_TOKEN_NOT_INSERT
                Dim szMSG As String = main.frm_Agent_msg_Attivazione_TokenNotInsert.Replace("[Belleno]", main.strProductName)
                szMSG = szMSG & "( " & main.frm_Agent_msg_Attivazione_NumberException & (nResult * -10).ToString & ")"
                MsgBox(szMSG)
            ' Device errors use the same numbered format as network errors, with a different
            ' explanatory line.
            Case APP_ERR_CODE.APP_ERR_DEVICE
                Dim szMSG As String = main.frm_Agent_msg_Attivazione_ErrorNumber
                szMSG = szMSG & ((nResult * -10)).ToString & ")."
                szMSG = szMSG & Chr(13) & Chr(10) & main.frm_Agent_msg_Attivazione_Error130
                MsgBox(szMSG)
            ' A full token adds the text about starting initialization before the scaled code.
            Case APP_ERR_CODE.APP_ERR_CERT_FULL
                Dim szMSG As String = main.frm_Agent_msg_Attivazione_TokenFull.Replace("[Belleno]", main.strProductName)
                szMSG = szMSG & Chr(13) & Chr(10) & main.frm_Agent_msg_Attivazione_StartInit
                szMSG = szMSG & "( " & main.frm_Agent_msg_Attivazione_NumberException & (nResult * -10).ToString & ")"
                MsgBox(szMSG)
            Case APP_ERR_CODE.APP_ERR_CODE_NOT_ACTIVED
                Dim szMSG As String = main.frm_Agent_msg_Attivazione_CodeNotActivated
                szMSG = szMSG & "( " & main.frm_Agent_msg_Attivazione_NumberException & (nResult * -10).ToString & ")"

                MsgBox(szMSG)

            ' APP_ERR_CERT_ORG and APP_ERR_CERT_NOPIN both show the success message; codes not
            ' listed here show nothing.
            Case APP_ERR_CODE.APP_ERR_CERT_ORG
                MsgBox(main.frm_Agent_msg_Attivazione_OK)
            Case APP_ERR_CODE.APP_ERR_NOTIFY_OK
                ' The serials from the activation are shown, with its Password and User passed as
                ' the email and the license code.
                Dim frm As New frmSeriali
                frm.Seriali = nuovaAttivazione.ListaSeriali
                frm.email = nuovaAttivazione.Password
                frm.cl = nuovaAttivazione.User
                frm.ShowDialog()
            Case APP_ERR_CODE.APP_ERR_CERT_NOPIN
                MsgBox(main.frm_Agent_msg_Attivazione_OK)
        End Select
    End Function

    '
    ' Setta le chiavi di registro
    '
    Private Sub SetRegistry()
        Try
            Dim reg As RegistryKey
            Dim subReg As RegistryKey

            ' Both shell commands below point to the executable in the startup folder, so moving
            ' it leaves the registered commands on the old path.
            Dim strPath As String = Application.StartupPath & "\belleno.exe"
            Dim strBellenoExtension As String = ".mnk"
            Dim strBellenoFile As String = "MnkFile"

            'CONFIGURAZIONE DELL'IMPORTER
            reg = Registry.ClassesRoot.CreateSubKey(strBellenoExtension)
            ' The extension key's default value names the file-type key created next, which links
            ' .mnk files to its open command.
            reg.SetValue("", strBellenoFile)
            reg = Registry.ClassesRoot.CreateSubKey(strBellenoFile)
            reg.SetValue("", "Belleno")
            subReg = reg.CreateSubKey("shell\open\command")
            ' %1 expands to the file path, so opening a .mnk file runs the agent's executable
            ' with that path. Both are quoted, so a path with spaces stays one argument.
            subReg.SetValue("", """" & strPath & """ ""%1""")

            ' The * key applies to every file type, so this adds a verb, labelled with the
            ' localized string, to the context menu of any file.
            reg = Registry.ClassesRoot.CreateSubKey("*\shell\belleno")
            reg.SetValue("", main.reg_CrittografiaBelleno.Replace("[Belleno]", main.strProductName))
            subReg = reg.CreateSubKey("command")
            subReg.SetValue("", """" & strPath & """ ""%1""")

            reg = Nothing
            subReg = Nothing
        Catch ex As Exception
            ' Writing under HKEY_CLASSES_ROOT can fail without enough rights; the exception is
            ' only logged, and any keys already written stay in place.
            log.Error("#8# Catturata eccezione: " & ex.Message & Chr(13) & Chr(10) & "Sorgente eccezione: " & ex.StackTrace)

        End Try
    End Sub

    '
    ' Gestione Menu di Contesto
    '
    Private Sub m_mnkContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnkContextMenu.Popup
        ' The menu is refreshed only after a certificate has been found; otherwise it opens as it
        ' was last built.
        If (mnkCertificato.Founded) Then
            RefreshContextMenu()
        Else
        End If
    End Sub

    '
    ' Mostra Belleno
    '
    Private Sub m_mnuShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuShow.Click
        ' Both show entries call ShowMain and differ only in the string they pass.
        ShowMain("Belleno")
    End Sub

    '
    ' Mostra Identita' digitale
    '
    Private Sub m_mnuIdDigitale_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuIdDigitale.Click
        ShowMain("Identita-Digitale")
    End Sub

    '
    ' Menu contestuale: aggiungi nuova macro
    '
    Private Sub m_mnuRec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuRec.Click
        Try
            ' StopTimers runs first; the mode is stored in m_forzatura before being passed, with
            ' m_timerForzatura, to InstallForceHook.
            StopTimers()

            m_forzatura = TIPO_FORZATURA.REGISTRAZIONE_INIZIO
            RegisterESCKey(True)
            VisualizzazioneMessaggi.ShowTrayInfo(main.frm_Agent_bln_rec_force_title, main.frm_Agent_bln_rec_force_msg)
            m_Hook.InstallForceHook(m_timerForzatura, m_forzatura)

        Catch ex As Exception
            log.Error("#11# Catturata Eccezione: " & ex.Message & Chr(13) & Chr(10) & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    '
    ' Menu contestuale: Forza login
    '
    Private Sub m_mnuForceLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuForceLogin.Click
        Try
            StopTimers()
            ' Same sequence as forced recording, with LOGIN as the mode.
            m_forzatura = TIPO_FORZATURA.LOGIN
            RegisterESCKey(True)
            VisualizzazioneMessaggi.ShowTrayInfo(main.frm_Agent_bln_login_force_title, main.frm_Agent_bln_login_force_msg)
            m_Hook.InstallForceHook(m_timerForzatura, m_forzatura)
        Catch ex As Exception
            log.Error("#12# Catturata Eccezione: " & ex.Message & Chr(13) & Chr(10) & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    '
    ' Menu contestuale: Disabilita/abilita toolbar
    '
    Private Sub m_mnuInstallToolbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuInstallToolbar.Click
        Try
            ' The item's current text decides the action: the install label enables the toolbar,
            ' and any other text disables it.
            If m_mnuInstallToolbar.Text.Equals(frm_Agent_InstallToolbar) Then
                EnableToolBar()
            Else
                DisableToolBar(ShellWindowsHandler)
            End If

        Catch ex As Exception
            log.Error("#13# Catturata Eccezione: " & ex.Message & Chr(13) & Chr(10) & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    '
    ' Menu contestuale: Backup Belleno
    '
    Private Sub m_mnuBackup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuBackup.Click
        ' The menu is disabled for the whole operation and re-enabled after the Try, so it comes
        ' back even when an exception is caught.
        SetShowContextMenu(False, False)
        Try
            ' CheckPin returns APP_ERR_OK or one of the CPin values handled at the end of the
            ' method.
            Dim iResult As Integer = myCPin.CheckPin(main.frm_backup_title)
            If iResult = APP_ERR_CODE.APP_ERR_OK Then
                log.Info("## Avvio Procedura Backup ##")
                Dim result As CBackupRestore.RESULT
                Dim backupFile As CBackupRestore = New CBackupRestore(m_macroPath)
                result = backupFile.Backup
                backupFile = Nothing
                Select Case result.iEsito
                    Case APP_ERR_CODE.APP_ERR_OK
                        MsgBox(frm_backup_msg_ok)
                    Case Else
                        Dim szMSG As String = ""
                        Select Case result.iEsito
                            Case APP_ERR_CODE.APP_ERR_INIT
                                log.Error("#14# Catturata eccezione in " & result.strNomeFunzione & ": " & result.strExceptionMsg & Chr(13) & Chr(10) & "Sorgente eccezione: " & result.strExceptionStack)
                                szMSG = frm_backup_msg_err_70
                            ' No PIN entered leaves szMSG empty, so no error dialog appears; codes
                            ' not listed behave the same way.
                            Case APP_ERR_CODE.APP_ERR_NO_PIN_ENTERED
                            Case APP_ERR_CODE.APP_ERR_UNKNOWN
                                szMSG = frm_backup_msg_err_70
                            ' The importer error shows its own message box and clears szMSG, so
                            ' frmErrorBackup is not shown as well.
                            Case APP_ERR_CODE.APP_ERR_IMPORTER
                                MsgBox(frm_backup_msg_err_10)
                                szMSG = ""
                            Case APP_ERR_CODE.APP_ERR_ERROR_PERMISSION
                                szMSG = frm_Backup_msg_PermissionError
                            Case APP_ERR_CODE.APP_ERR_BACKUP_MNK
                                szMSG = frm_backup_msg_err_20
                            Case APP_ERR_CODE.APP_ERR_BACKUP_PIN
                                szMSG = frm_backup_msg_err_100
                            Case APP_ERR_CODE.APP_ERR_BACKUP_CERT
                                szMSG = frm_backup_msg_err_30
                            Case APP_ERR_CODE.APP_ERR_COPY_SKI_SPC
                                szMSG = frm_backup_msg_err_40
                            Case APP_ERR_CODE.APP_ERR_BACKUP_LICENSE
                                szMSG = frm_backup_msg_err_50
                            Case APP_ERR_CODE.APP_ERR_COPY_FILE_MNK
                                szMSG = frm_backup_msg_err_60
                            ' -12 and -14 are matched as plain numbers rather than named codes.
                            Case -12
                                szMSG = frm_backup_msg_err_70
                            Case APP_ERR_CODE.APP_ERR_BACKUP_MFT
                                szMSG = frm_backup_msg_err_80
                            Case -14
                                szMSG = frm_backup_msg_err_90
                        End Select
                        If Not szMSG.Equals("") Then
                            Dim errBck As frmErrorBackup = New frmErrorBackup(szMSG)
                            errBck.ShowDialog()
                            errBck = Nothing
                        End If
                End Select
            ElseIf (iResult = CPin.PIN_NOTDEF OrElse iResult = CPin.PIN_ESCAPE) Then
            ElseIf iResult = CPin.PIN_WRONG Then
                ' A wrong PIN closes the agent with -5; an undefined or escaped PIN does nothing.
                CloseMe(-5)
            End If
        Catch ex As Exception
            log.Error("#15# Catturata eccezione: " & ex.Message & Chr(13) & Chr(10) & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        SetShowContextMenu(True, False)
    End Sub

    '
    ' Menu contestuale: Restore Belleno
    '
    Private Sub m_mnuRestore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuRestore.Click
        ' Same menu disable and re-enable bracket as backup.
        SetShowContextMenu(False, False)
        Try
            Dim iResult As Integer = myCPin.CheckPin(main.frm_restore_title)
            If iResult = APP_ERR_CODE.APP_ERR_OK Then
                log.Info("## Avvio Procedura Restore ##")
                Dim result As CBackupRestore.RESULT
                Dim backupFile As CBackupRestore = New CBackupRestore(m_macroPath)
                result = backupFile.Restore
                backupFile = Nothing

                Select Case result.iEsito
                    Case APP_ERR_CODE.APP_ERR_OK
                        ' LoadMapProcess runs before the success message, so the restored data is
                        ' reloaded before the user is told the restore succeeded.
                        LoadMapProcess()
                        MsgBox(frm_restore_msg_ok)
                    Case APP_ERR_CODE.APP_ERR_INIT
                        log.Error("#16# Catturata eccezione in " & result.strNomeFunzione & ": " & result.strExceptionMsg & Chr(13) & Chr(10) & "Sorgente eccezione: " & result.strExceptionStack)
                        MsgBox(frm_restore_msg_err_70, MsgBoxStyle.Critical)
                    ' No PIN entered shows nothing, as do codes not listed here.
                    Case APP_ERR_CODE.APP_ERR_NO_PIN_ENTERED
                    Case APP_ERR_CODE.APP_ERR_RESTORE_UNKNOWN
                        MsgBox(frm_restore_msg_err_70, MsgBoxStyle.Critical)
                    Case APP_ERR_CODE.APP_ERR_IMPORTER
                        MsgBox(frm_restore_msg_err_10, MsgBoxStyle.Critical)
                    Case APP_ERR_CODE.APP_ERR_RESTORE_SKI_SPC
                        MsgBox(frm_restore_msg_err_20, MsgBoxStyle.Critical)
                    Case APP_ERR_CODE.APP_ERR_RESTORE_MFT
                        MsgBox(frm_restore_msg_err_30, MsgBoxStyle.Critical)
                    Case APP_ERR_CODE.APP_ERR_RESTORE_FILE_MNK
                        MsgBox(frm_restore_msg_err_40, MsgBoxStyle.Critical)
                    Case -13
                        MsgBox(frm_restore_msg_err_80, MsgBoxStyle.Critical)
                    ' -16 and APP_ERR_ERROR show the same message.
                    Case -16
                        MsgBox(frm_restore_msg_err_100, MsgBoxStyle.Critical)
                    Case APP_ERR_CODE.APP_ERR_NOT_FOUND
                        MsgBox(frm_restore_msg_err_110, MsgBoxStyle.Critical)
                    Case APP_ERR_CODE.APP_ERR_ERROR
                        MsgBox(frm_restore_msg_err_100, MsgBoxStyle.Critical)
                End Select
            ElseIf (iResult = CPin.PIN_NOTDEF OrElse iResult = CPin.PIN_ESCAPE) Then
            ElseIf iResult = CPin.PIN_WRONG Then
                ' As with backup, a wrong PIN closes the agent with -5.
                CloseMe(-5)
            End If
        Catch ex As Exception
            log.Error("#17# Catturata eccezione: " & ex.Message & Chr(13) & Chr(10) & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        SetShowContextMenu(True, False)
    End Sub

End Class
