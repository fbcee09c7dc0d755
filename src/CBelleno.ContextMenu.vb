' Builds, labels and handles the tray context menu of the CBelleno form. InitContextMenu creates
' every MenuItem, RefreshContextMenu arranges them into the menu tree, and LocalizeContextMenu
' sets their captions from resource strings, so InitContextMenu must run before the other two.
' Most click handlers call SetShowContextMenu(False, False) before their work and
' SetShowContextMenu(True, False) in a Finally block, so the second call runs even after an
' exception. Actions on certificates, PINs or logon settings first go through myCPin, and a
' wrong-PIN result leads to CloseMe(-5).
Imports System.IO
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates
Imports Belleno.Security

Partial Public Class CBelleno
    Inherits System.Windows.Forms.Form

#Region "member variable"


#End Region

    ''' <summary>
    ''' Opens the file encryption dialog modally; any exception is logged, and the menu state is
    ''' restored in Finally.
    ''' </summary>
    Private Sub m_mnuCryptFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuCryptFile.Click

        Try

            SetShowContextMenu(False, False)

            log.Info("Crittografia file.")
            Dim frmCryptf As New frmCryptFile("")
            frmCryptf.ShowDialog()

        Catch ex As Exception

            log.Error("#18# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            SetShowContextMenu(True, False)

        End Try

    End Sub


    ''' <summary>
    ''' Imports a PFX certificate in four steps: PIN check, file selection dialog, password dialog,
    ''' then Certificates.ImportaCertificato, whose integer result is mapped to a log entry and a
    ''' message box. The token is flagged busy for the whole operation and released in Finally.
    ''' </summary>
    Private Sub m_mnuImportPFX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuImportPFX.Click

        Try

            If myToken IsNot Nothing Then
                myToken.IsBusy = True
            End If

            SetShowContextMenu(False, False)

            ' Any result other than PIN_OK, PIN_NOTDEF, PIN_ESCAPE or PIN_WRONG falls through
            ' every branch and does nothing.
            Dim iResult As Integer = myCPin.CheckPin(frm_Agent_mnu_ImportPFX)

            If iResult = CPin.PIN_OK Then

                ' The verified PIN is read right after the check and passed to the import as its
                ' third argument.
                Dim pinUtente As String = myCPin.PIN

                ' Mostra dialog per importare certificato pfx (selezione file - selezione tipo - Inserimento pwd)
                Dim frmImportPFX As New frmImportPFX()

                If frmImportPFX.ShowDialog() = DialogResult.OK Then

                    ' The chosen file name is copied out before the dialog is disposed.
                    Dim NomePFX As String = frmImportPFX.NomePFX

                    frmImportPFX.Dispose()

                    Dim pwd As New frmInputPwd()

                    ' Recupera password del certificato
                    If pwd.ShowDialog() = DialogResult.OK Then

                        ' The password is copied out before the dialog is disposed, then passed
                        ' with the file name and PIN to the import.
                        Dim pwdPFX As String = pwd.Password

                        pwd.Dispose()

                        ' Importa certificato in formato pfx
                        Dim esito As Integer = Certificates.ImportaCertificato(NomePFX, pwdPFX, pinUtente)
                        ' Verifica esito operazione
                        Select Case esito
                            ' Each Case shows its own message box; a result matched by no Case,
                            ' such as -2, -3 or 2, produces neither a log entry nor a message.
                            Case -10
                                ' Nessun certificato caricato in memoria. 
                                log.Error("Errore ImportCertFromMemory: " & esito.ToString())
                                MsgBox(frm_Agent_ImportPFX_NoLoaded)
                            Case -9
                                ' Eccezione non gestita
                                log.Error("Importa certificato - Eccezione non gestita.")
                                MsgBox(msg_Mobile_NotManagedException)
                            ' A range case: a result of -7 lands here, the same as -8 and -6.
                            Case -8 To -6
                                ' Errore in apertura storage certificati
                                log.Error("Importa certificato - Errore nell'apertura dello storage dei certificati.")
                                MsgBox(msg_Mobile_ErrorOpenStorage)
                            Case -5
                                'password sbagliata
                                log.Error("Importa certificato - Password del certificato errata: " & NomePFX)
                                MsgBox(msg_Mobile_ErrorPwd)
                            Case -4
                                'certificato non valido
                                log.Error("Importa certificato - Certificato non valido.")
                                MsgBox(msg_Mobile_ErrorCertificate)
                            Case -1
                                'eccezione catturata
                                log.Error("Importa certificato - Eccezione catturata.")
                                MsgBox(msg_Mobile_Exception)
                            ' Both 0 and 1 count as success.
                            Case 0, 1
                                MsgBox(frm_Agent_ImportPFX_Success)
                            ' The positive codes 32 and 130 are logged with their value and shown
                            ' with the wrong-password and token-full messages.
                            Case 32
                                log.Error("Errore ImportCertFromMemory: " & esito.ToString())
                                MsgBox(frm_Agent_msg_WrongCertPwd)
                            Case 130
                                log.Error("Errore ImportCertFromMemory: " & esito.ToString())
                                MsgBox(frm_Agent_ImportPFX_TokenFull)
                        End Select
                    Else
                        ' Cancelling the password dialog skips the import and tells the user it
                        ' cannot proceed without a password.
                        MsgBox(frm_agent_msg_NoImportWithoutPwd)
                    End If

                End If

                ' Libera dialog selezione file
                frmImportPFX.Dispose()

            ElseIf iResult = CPin.PIN_NOTDEF Or iResult = CPin.PIN_ESCAPE Then
                'il PIN non è stato digitato o l'utente ha premuto su annulla
            ElseIf iResult = CPin.PIN_WRONG Then
                ' A wrong PIN ends the program through CloseMe with -5, the same code the other
                ' PIN-protected handlers use.
                CloseMe(-5)
            End If


        Catch ex As Exception

            log.Error("#19# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            SetShowContextMenu(True, False)

            If myToken IsNot Nothing Then
                myToken.IsBusy = False
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Toggles Windows logon integration based on m_statoWindowsLogin. The return value -100 leads
    ''' to CloseMe(-5) and -99 to CloseMe(1); for every other value the logon menu is refreshed.
    ''' This handler has no Try block, so the second SetShowContextMenu call runs only if nothing
    ''' before it throws.
    ''' </summary>
    Private Sub m_mnuWLStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuWLStatus.Click
        SetShowContextMenu(False, False)

        Select Case WindowsLogin.EnableDisableWinLogin(m_statoWindowsLogin, Nothing)
            Case -100
                CloseMe(-5)
            Case -99
                CloseMe(1)
        End Select

        ' Called after the toggle so the menu is rebuilt from the state the toggle left behind.
        RefreshWinLogonMenu()

        SetShowContextMenu(True, False)

        Exit Sub

    End Sub


    Private Sub m_mnuWLManagement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuWLManagement.Click

        Try

            SetShowContextMenu(False, False)

            ' Checks the PIN with an empty prompt string, unlike the PFX import, which passes a
            ' resource prompt.
            Dim result As Integer = myCPin.CheckPin("")

            If (result = CPin.PIN_OK) Then

                'GINA Management Form
                Dim frmGina As New frmGinaManager
                ' The management form is shown modally and only after a successful PIN check.
                frmGina.ShowDialog()
                frmGina = Nothing

            ElseIf result = CPin.PIN_NOTDEF Or result = CPin.PIN_ESCAPE Then
                'annullato
            ElseIf result = CPin.PIN_WRONG Then
                CloseMe(-5)
            End If

        Catch ex As Exception

            log.Error("#21# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            SetShowContextMenu(True, False)

        End Try

    End Sub


    ''' <summary>
    ''' Changes the user PIN, then re-encrypts the data tied to the old PIN, and offers a backup of
    ''' the macro file if any macros exist. The tray icon shows iconOff for the whole operation and
    ''' goes back to iconDefault in Finally.
    ''' </summary>
    Private Sub m_mnuChangePin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuChangePin.Click

        Try

            SetShowContextMenu(False, False)
            m_mnkIcon.Icon = iconOff

            Dim vecchioPIN As String = ""
            ' ChangePin result codes used below: 0 means success, -1 and -2 mean an error message,
            ' -3 means no PIN was verified, and -100 closes the program. vecchioPIN starts empty
            ' and is later passed as the old PIN to each re-encryption call.
            Dim res As Integer = myCPin.ChangePin(vecchioPIN, False)

            If res = 0 Then
                MsgBox(frm_change_PIN_msg_Change_Pin_OK)
                ' The GINA PIN and the stored mobile certificates are re-encrypted only when the
                ' certificate's version is MOBILE.
                If mnkCertificato.VersioneBelleno.Equals(Certificato.VERSIONE_BELLENO.MOBILE) Then
                    CambiaPinGina(vecchioPIN, myCPin.PIN)
                    CMobile.RecryptCerts(vecchioPIN, myCPin.PIN)
                End If

                ' Macros are re-encrypted for every version; if this fails, the same error as a
                ' failed PIN change is shown even though the PIN itself was already changed.
                If RecryptMacros(vecchioPIN, myCPin.PIN) Then
                    ' The backup offer appears only when at least one macro exists.
                    If macros.NumeroMacro > 0 Then
                        ' The prompt is built from five resource strings, including the Yes and No
                        ' button labels. The product name replaces "[Belleno]" only in the last
                        ' piece.
                        Dim frmSure As New frmSure(frm_change_PIN_Backup1 & frm_Sure_btnSi & frm_change_PIN_Backup2 & frm_Sure_btnNo & frm_change_PIN_Backup3.Replace("[Belleno]", strProductName))
                        If (frmSure.ShowDialog() = DialogResult.Yes) Then
                            Dim resSure As New CBackupRestore.RESULT  'inizializzo una struttura che mi conterrà il risultato ottenuto dalla classe di backup
                            Dim backupFile As CBackupRestore = New CBackupRestore(macroFilePath)

                            ' Backs up the file at macroFilePath; an iEsito of 0 is success and
                            ' any other value shows the backup error message.
                            resSure = backupFile.Backup()
                            If resSure.iEsito = 0 Then
                                MsgBox(frm_backup_msg_ok)
                            Else
                                MsgBox(frm_backup_msg_err_70)
                            End If

                            backupFile = Nothing

                        End If
                        frmSure.Dispose()
                    End If
                Else
                    MsgBox(frm_change_PIN_msg_Change_Pin_Error)
                End If

            ElseIf res = -1 Or res = -2 Then
                MsgBox(frm_change_PIN_msg_Change_Pin_Error)
            ElseIf res = -3 Then
                'Nessun PIN verificato.
            ElseIf res = -100 Then
                CloseMe(-5)
            End If

        Catch ex As Exception

            log.Error("#22# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            m_mnkIcon.Icon = iconDefault
            SetShowContextMenu(True, False)

        End Try

    End Sub


    ''' <summary>
    ''' Shows the setup dialog. If it reports changes, timers, playback speed and the hotkey are
    ''' reapplied from configMnk, and the configuration is saved. Otherwise three timeouts are put
    ''' back to the values captured before the dialog opened.
    ''' </summary>
    Private Sub m_mnuSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuSetup.Click
        Try

            SetShowContextMenu(False, False)

            Dim setupFrm As New frmSetup
            ' These snapshots are taken before ShowDialog so a cancelled dialog can undo any edits
            ' the form made to these three settings.
            Dim iOldPinTimeOut As Integer = configMnk.PinTimeOut
            Dim iOldProcessTimeOut As Integer = configMnk.ProcessTimeOut
            Dim iOldActiveMonitorTimeOut As Integer = configMnk.ActiveMonitorTimeOut

            setupFrm.ShowDialog()

            If setupFrm.SetupModified Then

                ' The timers pick up the new intervals straight from configMnk; for example, an
                ' ActiveMonitorTimeOut of 5000 makes m_timerActiveMonitor tick every 5000 ms.
                m_timerActiveMonitor.Interval = configMnk.ActiveMonitorTimeOut
                m_timerCheckProc.Interval = configMnk.ProcessTimeOut
                RecPlay1.SloMoFactor = configMnk.SpeedFactor
                ' Re-registers the hotkey so a changed setting takes effect without a restart.
                RegisterHotKey(True)

                ' Saved only on the modified path, so a cancelled dialog writes nothing.
                configMnk.SaveCryptoXML()

                ' Captions are reloaded, which also refreshes the install/uninstall toolbar
                ' caption from configMnk.WantTB.
                LocalizeContextMenu()

            Else
                ' Ripristino vecchi valori
                configMnk.PinTimeOut = iOldPinTimeOut
                ' Only these three values are restored; any other setting the dialog changed stays
                ' in configMnk.
                configMnk.ProcessTimeOut = iOldProcessTimeOut
                configMnk.ActiveMonitorTimeOut = iOldActiveMonitorTimeOut
            End If

            setupFrm.Dispose()

        Catch ex As Exception

            log.Error("#23# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            SetShowContextMenu(True, False)

        End Try

    End Sub


    ''' <summary>
    ''' Shows the quick guide; each of the help handlers below follows the same hide, act, restore
    ''' pattern.
    ''' </summary>
    Private Sub m_mnuGuida_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuGuida.Click


        Try

            SetShowContextMenu(False, False)

            'visualizza la guida rapida
            Help.ShowGuida(False)


        Catch ex As Exception

            log.Error("#24# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            SetShowContextMenu(True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Shows the release notes through Help.ShowNews.
    ''' </summary>
    Private Sub m_mnuDisplayNews_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuDisplayNews.Click

        Try

            SetShowContextMenu(False, False)

            'visualizza le novita
            Help.ShowNews()

        Catch ex As Exception

            log.Error("#25# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            SetShowContextMenu(True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Shows the intro through Help.ShowIntro; its menu entry depends on m_displayIntro, which
    ''' InitContextMenu sets.
    ''' </summary>
    Private Sub m_mnuDisplayIntro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuDisplayIntro.Click

        Try

            SetShowContextMenu(False, False)

            Help.ShowIntro()

        Catch ex As Exception

            log.Error("#26# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            SetShowContextMenu(True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the manual. A Win32Exception is caught first so the native error code can be checked
    ''' before the general handler.
    ''' </summary>
    Private Sub m_mnuManual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuManual.Click

        Try

            SetShowContextMenu(False, False)

            'visualizza il manuale
            Help.ShowManual()

        Catch ex As ComponentModel.Win32Exception

            ' The exception is always logged; a message box follows only for the code below.
            log.Error("#27# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

            'Acrobat Non installato
            If ex.NativeErrorCode = 1155 Then
                ' 1155 is the Win32 error for a file type with no associated application, so the
                ' user is told no viewer is installed.
                MsgBox(frm_Agent_msg_error_No_Acrobat)
            End If

        Catch ex As Exception

            log.Error("#28# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            SetShowContextMenu(True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Shows the support information through Help.ShowSupport.
    ''' </summary>
    Private Sub m_mnuSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuSupport.Click


        Try

            SetShowContextMenu(False, False)

            'visualizza il supporto
            Help.ShowSupport()

        Catch ex As Exception

            log.Error("#29# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            SetShowContextMenu(True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Shows the info box through Help.ShowInfo.
    ''' </summary>
    Private Sub m_mnuInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuInfo.Click
        Try

            SetShowContextMenu(False, False)

            'visualizza l'info box
            Help.ShowInfo()

        Catch ex As Exception

            log.Error("#30# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        Finally

            SetShowContextMenu(True, False)

        End Try
    End Sub

    ''' <summary>
    ''' Toggles the agent between disabled and enabled based on m_mnkState. The token is marked busy
    ''' on entry; only the re-enable branch clears it, so a disabled agent leaves the token flagged
    ''' busy until it is re-enabled.
    ''' </summary>
    Private Sub m_mnuDisable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuDisable.Click

        Try

            If myToken IsNot Nothing Then
                myToken.IsBusy = True
            End If

            If m_mnkState = True Then
                ' ********************************
                ' DISABILITA!
                ' ********************************
                SetStatus(False)
                ' Sets the PIN object's Reset flag on disable, after SetStatus(False).
                myCPin.Reset = True
            Else
                ' ********************************
                ' RIABILITA! 
                ' ********************************
                SetStatus(True)
                If myToken IsNot Nothing Then
                    myToken.IsBusy = False
                End If
            End If

        Catch ex As Exception

            log.Error("#31# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Closes the program with code 0, the code used for a normal user-requested exit.
    ''' </summary>
    Private Sub m_mnuClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuClose.Click

        CloseMe(0)

    End Sub

    ''' <summary>
    ''' Creates all menu objects, records which optional help files exist, builds the menu tree,
    ''' sets captions, and finally calls SetShowContextMenu(False, False). The MenuItem fields must
    ''' exist before RefreshContextMenu and LocalizeContextMenu touch them.
    ''' </summary>
    Private Sub InitContextMenu()

        Try

            ' A fresh ContextMenu is created on every call; RefreshContextMenu fills it.
            m_mnkContextMenu = New ContextMenu

            Me.m_mnuShow = New MenuItem
            Me.m_mnuIdDigitale = New MenuItem
            Me.m_mnuItemLine00 = New MenuItem
            Me.m_mnuRec = New MenuItem
            Me.m_mnuForceLogin = New MenuItem
            Me.m_mnuItemLine01 = New MenuItem

            Me.m_mnuUtility = New MenuItem

            Me.m_mnuInstallToolbar = New MenuItem
            Me.m_mnuItemLine013 = New MenuItem
            Me.m_mnuBackup = New MenuItem
            Me.m_mnuRestore = New MenuItem
            Me.m_mnuItemLine011 = New MenuItem
            Me.m_mnuCryptFile = New MenuItem
            Me.m_mnuItemLine012 = New MenuItem
            Me.m_mnuImportPFX = New MenuItem
            Me.m_mnuItemLine02 = New MenuItem
            Me.m_mnuGina = New MenuItem
            Me.m_mnuWLManagement = New MenuItem
            Me.m_mnuWLStatus = New MenuItem
            Me.m_mnuItemLine03 = New MenuItem
            Me.m_mnuConfigure = New MenuItem
            Me.m_mnuChangePin = New MenuItem
            Me.m_mnuSetup = New MenuItem
            Me.m_mnuItemLine04 = New MenuItem
            Me.m_mnuHelp = New MenuItem
            Me.m_mnuGuida = New MenuItem
            Me.m_mnuDisplayNews = New MenuItem
            Me.m_mnuDisplayIntro = New MenuItem
            Me.m_mnuManual = New MenuItem
            Me.m_mnuSupport = New MenuItem
            Me.m_mnuInfo = New MenuItem
            Me.m_mnuItemLine051 = New MenuItem
            Me.m_mnuDisable = New MenuItem
            Me.m_mnuItemLine06 = New MenuItem
            Me.m_mnuClose = New MenuItem

            ' The intro entry is enabled only if the _intro.exe file exists under the
            ' application's startup folder.
            If System.IO.File.Exists(Application.StartupPath & "\Intro\_intro.exe") Then
                m_displayIntro = True
            Else
                log.Debug("--debug msg 3--: _intro.exe")
                m_displayIntro = False
            End If

            ' The guide and news flags depend on whether the file paths returned by
            ' Help.RecuperaNomeFileAiuto exist on disk.
            Dim guida As String = Help.RecuperaNomeFileAiuto(Help.TIPO_AIUTO.GUIDA_RAPIDA)
            If System.IO.File.Exists(guida) Then
                m_displayGuida = True
            Else
                log.Debug("--debug msg 3--: _" & guida)
                m_displayGuida = False
            End If

            Dim novita As String = Help.RecuperaNomeFileAiuto(Help.TIPO_AIUTO.NOVITA)
            If System.IO.File.Exists(novita) Then
                m_displayNews = True
            Else
                log.Debug("--debug msg 3--: _" & novita)
                m_displayNews = False
            End If

            ' Order matters: the tree is built first, then labelled, then
            ' SetShowContextMenu(False, False) runs on the finished items.
            RefreshContextMenu()

            ' Voci del menu di Belleno
            LocalizeContextMenu()

            ' Nasconde voci di menu
            SetShowContextMenu(False, False)

        Catch ex As Exception

            log.Error("#32# Catturata Eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        End Try

    End Sub


    ''' <summary>
    ''' Sets each item's caption from its resource string; it is public and can be called again, for
    ''' example after setup changes, without rebuilding the tree.
    ''' </summary>
    Public Sub LocalizeContextMenu()
        Try

            m_mnuShow.Text = frm_Agent_mnu_Show
            m_mnuIdDigitale.Text = frm_Agent_mnu_IdentitaDigitale
            m_mnuRec.Text = frm_Agent_mnu_Rec
            m_mnuForceLogin.Text = frm_Agent_mnu_Force_Login
            m_mnuUtility.Text = frm_Agent_mnu_utility
            m_mnuBackup.Text = frm_Agent_mnu_Backup
            m_mnuRestore.Text = frm_Agent_mnu_Restore
            m_mnuCryptFile.Text = frm_Agent_mnu_CryptFile
            m_mnuImportPFX.Text = frm_Agent_mnu_ImportPFX
            m_mnuGina.Text = frm_Agent_mnu_Gina
            m_mnuWLStatus.Text = frm_Agent_mnu_WinLogon_Disable
            m_mnuWLManagement.Text = frm_Agent_mnu_WinLogon_Manage
            m_mnuConfigure.Text = frm_Agent_mnu_Configure
            m_mnuChangePin.Text = frm_Agent_mnu_Pin_Change
            m_mnuSetup.Text = frm_Agent_mnu_Setup
            m_mnuHelp.Text = frm_Agent_mnu_Help
            ' Only the news caption has the "[Belleno]" token replaced with strProductName.
            m_mnuDisplayNews.Text = frm_Agent_mnu_DisplayNews.Replace("[Belleno]", strProductName)
            m_mnuDisplayIntro.Text = frm_Agent_mnu_DisplayIntro
            m_mnuManual.Text = frm_Agent_mnu_Manual
            m_mnuInfo.Text = frm_Agent_mnu_Info
            m_mnuSupport.Text = frm_Agent_mnu_Support
            m_mnuGuida.Text = frm_Agent_mnu_Guida
            ' The toolbar entry reads Uninstall when configMnk.WantTB is true and Install
            ' otherwise.
            m_mnuInstallToolbar.Text = If(configMnk.WantTB, frm_Agent_UninstallToolbar, frm_Agent_InstallToolbar)
            m_mnuDisable.Text = frm_Agent_mnu_Disable
            m_mnuClose.Text = frm_Agent_mnu_close

        Catch ex As Exception

            log.Error("#33# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the menu tree from scratch. The top level holds 17 entries with indices 0 to 16,
    ''' and Utility, Gina, Configure and Help each hold their own submenu. Each Text of "-" turns an
    ''' item into a separator.
    ''' </summary>
    Private Sub RefreshContextMenu()
        Try

            ' Clearing first lets this method run repeatedly without duplicating items; each
            ' submenu is cleared the same way before it is refilled.
            m_mnkContextMenu.MenuItems.Clear()
            m_mnkContextMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_mnuShow, Me.m_mnuIdDigitale, Me.m_mnuItemLine00, Me.m_mnuRec, Me.m_mnuForceLogin, Me.m_mnuItemLine01, Me.m_mnuUtility, Me.m_mnuItemLine02, Me.m_mnuGina, Me.m_mnuItemLine03, Me.m_mnuConfigure, Me.m_mnuItemLine04, Me.m_mnuHelp, Me.m_mnuGuida, Me.m_mnuItemLine051, Me.m_mnuDisable, Me.m_mnuItemLine06, Me.m_mnuClose})

            ' Voci del menu di Belleno
            m_mnuShow.Index = 0
            m_mnuIdDigitale.Index = 1
            m_mnuItemLine00.Index = 2
            m_mnuItemLine00.Text = "-"
            m_mnuRec.Index = 3
            m_mnuForceLogin.Index = 4
            m_mnuItemLine01.Index = 5
            m_mnuItemLine01.Text = "-"

            m_mnuUtility.Index = 6
            ' Utility's submenu holds eight entries: toolbar, separator, backup, restore,
            ' separator, file encryption, separator, PFX import.
            m_mnuUtility.MenuItems.Clear()

            'Inserimento voci del menu "utility"
            m_mnuUtility.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_mnuInstallToolbar, Me.m_mnuItemLine013, Me.m_mnuBackup, Me.m_mnuRestore, Me.m_mnuItemLine011, Me.m_mnuCryptFile, Me.m_mnuItemLine012, m_mnuImportPFX})
            'Mi assicuro che il menu toolbar venga sempre caricato per primo
            m_mnuInstallToolbar.Index = 0
            m_mnuItemLine013.Index = 1
            m_mnuItemLine013.Text = "-"
            m_mnuBackup.Index = 2
            m_mnuRestore.Index = 3
            m_mnuItemLine011.Index = 4
            m_mnuItemLine011.Text = "-"
            m_mnuCryptFile.Index = 5
            m_mnuItemLine012.Index = 6
            m_mnuItemLine012.Text = "-"
            m_mnuImportPFX.Index = 7
            m_mnuItemLine02.Index = 7
            m_mnuItemLine02.Text = "-"

            'Inserimento voci del sottomenu "gina management"
            m_mnuGina.Index = 8
            m_mnuGina.MenuItems.Clear()
            ' The Gina submenu holds logon management at index 0 and the enable/disable toggle at
            ' index 1.
            m_mnuGina.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.m_mnuWLManagement, Me.m_mnuWLStatus})
            Me.m_mnuWLManagement.Index = 0
            Me.m_mnuWLStatus.Index = 1

            'Voci dell'ultima parte del menu
            m_mnuItemLine03.Index = 9
            m_mnuItemLine03.Text = "-"

            ' Inserimento voci del sottomenu "configure"
            m_mnuConfigure.Index = 10
            m_mnuConfigure.MenuItems.Clear()
            ' Configure's submenu holds the PIN change at index 0 and setup at index 1.
            m_mnuConfigure.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {m_mnuChangePin, m_mnuSetup})
            m_mnuChangePin.Index = 0
            m_mnuSetup.Index = 1

            ' Seconda parte menu: help/disable
            m_mnuItemLine04.Index = 11
            m_mnuItemLine04.Text = "-"

            ' Inserimento voci del sottomenu "help"
            m_mnuHelp.Index = 12
            m_mnuHelp.MenuItems.Clear()
            ' Help's submenu holds six entries, indices 0 to 5, with the guide first.
            m_mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {m_mnuGuida, m_mnuDisplayNews, m_mnuDisplayIntro, m_mnuManual, m_mnuSupport, m_mnuInfo})
            m_mnuDisplayNews.Index = 1
            m_mnuGuida.Index = 0
            m_mnuDisplayIntro.Index = 2
            m_mnuManual.Index = 3
            m_mnuSupport.Index = 4
            m_mnuInfo.Index = 5

            'Voci dell'ultima parte del menu
            m_mnuItemLine051.Index = 13
            m_mnuItemLine051.Text = "-"
            m_mnuDisable.Index = 14
            m_mnuItemLine06.Index = 15
            m_mnuItemLine06.Text = "-"
            m_mnuClose.Index = 16

            ' Same WantTB rule as LocalizeContextMenu, so the caption is right even before
            ' localization runs.
            If configMnk.WantTB Then
                m_mnuInstallToolbar.Text = frm_Agent_UninstallToolbar
            Else
                m_mnuInstallToolbar.Text = frm_Agent_InstallToolbar
            End If

            ' Logon management and PFX import are disabled for a trial certificate or for one
            ' particular certificate subject; nothing here re-enables them, so they stay disabled
            ' until something outside this file does.
            If mnkCertificato IsNot Nothing AndAlso (mnkCertificato.Subject.Equals("Meldeza Belleno") OrElse CType(mnkCertificato.VersioneBelleno, [Certificato].VERSIONE_BELLENO).Equals([Certificato].VERSIONE_BELLENO.TRIAL)) Then
                m_mnuGina.Enabled = False
                m_mnuImportPFX.Enabled = False
            End If

        Catch ex As Exception

            log.Error("#34# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)

        End Try

    End Sub

End Class
