' Turns the custom Windows logon component on or off and reports the outcome as a CConst code.
' EnableDisableWinLogin first asks ImpersonificazioneAmministratore whether an account with enough
' rights is available. When VersioneBelleno is MOBILE, it installs or removes through CMobile.
' Otherwise installing needs an open token, a known serial number and a valid PIN before CGina
' installs. After a successful change the user may be offered a reboot, and accepting it closes
' the calling form. Exceptions are logged and become GINA_FILE_ERROR_GENERALIE instead of leaving
' the public function.
Imports Belleno.Org.Mentalis.Utilities
Imports Belleno.Sistema
Imports Belleno.Sistema.Utility

Namespace Security
Public Class WindowsLogin
    ''' <summary>
    ''' One log4net logger for the class, named after the declaring type found by reflection.
    ''' </summary>
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' sender is ByVal, so setting it to Nothing below clears only the local copy. The caller's
    ''' form is closed, but the caller's reference is untouched.
    ''' </summary>
    Public Shared Function EnableDisableWinLogin(ByVal statoWindowsLogin As CBelleno.STATO_WINDOWS_LOGIN, Optional ByVal sender As frmBelleno = Nothing) As Integer
        ' Stays 0 wherever no branch assigns a code: a successful non-mobile install, a failed
        ' mobile install, a rejected serial, an absent token, a declined confirmation or an
        ' unmatched login state.
        Dim retCode As Integer = 0

        Try

            ' Without an account that passes the rights check, nothing is installed or removed.
            If ImpersonificazioneAmministratore() = True Then
                Select Case statoWindowsLogin
                    'Abilitazione LogON dopo ctrl + alt + canc
                    Case CBelleno.STATO_WINDOWS_LOGIN.NON_ATTIVA
                        ' CMobile works from the application's start folder. Any result other than
                        ' GINA_FILE_ERROR_SUCCESS counts as failure.
                        If mnkCertificato.VersioneBelleno = Certificato.VERSIONE_BELLENO.MOBILE Then
                            Dim Ret As Integer = CMobile.installGINA(Application.StartupPath)
                            If Ret = CConst.GINA_FILE_ERROR_SUCCESS Then
                                ' Example: with users present, not on Vista and the reboot
                                ' accepted, the result is GINA_FILE_INSTALLED_MUSTREBOOT. If the
                                ' reboot is declined, it stays GINA_FILE_INSTALLED_SOMEUSERS.
                                If CMobile.SomeUsers Then
                                    retCode = CConst.GINA_FILE_INSTALLED_SOMEUSERS
                                    MsgBox(frm_Agent_msg_ok_gina_install)
                                    ' On Vista no reboot dialog appears, so the earlier code is
                                    ' kept.
                                    If VersioneWindows() <> "Vista" Then
                                        Dim frmR As New frmReboot
                                        Dim ris = frmR.ShowDialog()
                                        frmR = Nothing
                                        If ris = Windows.Forms.DialogResult.OK Then
                                            ' The calling form, if any, is closed only after the
                                            ' user accepts the reboot dialog.
                                            If Not (sender Is Nothing) Then
                                                sender.Close()
                                                sender = Nothing
                                            End If
                                            retCode = CConst.GINA_FILE_INSTALLED_MUSTREBOOT
                                        End If
                                    End If
                                Else
                                    MsgBox(frm_Agent_msg_error_gina_NoUser)
                                    ' The user manager lets accounts be added, and SomeUsers is
                                    ' then asked again to decide whether the install is kept.
                                    Dim frmGinaMgr As New frmGinaManager
                                    frmGinaMgr.ShowDialog()
                                    frmGinaMgr = Nothing
                                    If Not CMobile.SomeUsers() Then
                                        retCode = CConst.GINA_FILE_INSTALLED_NOUSER
                                        MessageBox.Show(frm_Agent_msg_error_gina_NoUser_Reboot, strProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        ' With still no users the component is removed again. A
                                        ' code below GINA_FILE_ERROR_SUCCESS is only logged, and
                                        ' retCode keeps GINA_FILE_INSTALLED_NOUSER.
                                        Dim code As Integer = CMobile.uninstallGINA(Application.StartupPath)
                                        If code < CConst.GINA_FILE_ERROR_SUCCESS Then log.Error("Non ci sono utenti e non sono riuscito a disinstallare Gina")
                                    Else
                                        ' Unlike the users-present branch, declining the reboot
                                        ' here leaves retCode at 0 rather than SOMEUSERS.
                                        If VersioneWindows() <> "Vista" Then
                                            Dim frmR As New frmReboot
                                            Dim ris = frmR.ShowDialog()
                                            frmR = Nothing
                                            If ris = Windows.Forms.DialogResult.OK Then
                                                If Not (sender Is Nothing) Then
                                                    sender.Close()
                                                    sender = Nothing
                                                End If
                                                retCode = CConst.GINA_FILE_INSTALLED_MUSTREBOOT
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' Install failure is shown to the user only.
                                MsgBox(frm_Agent_msg_error_gina_install)
                            End If
                        Else
                            'Abilitazione LogON dopo ctrl + alt + canc
                            If myToken.Open = True Then
                                'controllo che chi mi ha messo la chiavetta sia previsto in filogzione
                                If Not Certificates.CheckSerialNumber(mnkCertificato.NumeroSeriale) Then
                                    'Non ci provi neanche
                                    ShowTrayError(frm_Agent_bln_err_token, frm_Agent_msg_error_Bad_user.Replace("[Belleno]", strProductName))
                                Else
                                    ' The CheckPin result decides the branch: PIN_OK installs,
                                    ' PIN_ESCAPE yields NOTINSTALLREQUIREDPIN, and any other
                                    ' status leaves retCode unchanged.
                                    myCPin.Reset = True
                                    Dim statoPin As Integer = myCPin.CheckPin()
                                    If statoPin = CPin.PIN_OK Then
                                        ' An existing HCGina.dll in the system directory is
                                        ' deleted first. If the delete fails, it is logged and
                                        ' installation still goes ahead.
                                        If System.IO.File.Exists(Environment.SystemDirectory & "\HCGina.dll") Then
                                            Try
                                                System.IO.File.Delete(Environment.SystemDirectory & "\HCGina.dll")
                                            Catch ex As Exception
                                                log.Error("Il file HCGina potrebbe essere bloccato dal S.O.")
                                                log.Error("Cancellazione HCGina: " & ex.Message)
                                            End Try
                                        End If
                                        Dim gina_code As Integer = 0
                                        ' gina_code is filled by reference. Success leaves retCode
                                        ' at 0, whatever happens with users afterwards.
                                        If CGina.GinaInstall(gina_code) Then
                                            'Verifico gli utenti Gina OK
                                            If CGina.SomeUsers = True Then
                                                'Se ci sono utenti ok
                                                MsgBox(frm_Agent_msg_ok_gina_install)
                                            Else
                                                'Se non ci sono utenti installati chiedo dialogo te li inserisci ora ???
                                                MsgBox(frm_Agent_msg_error_gina_NoUser)
                                                ' This is the same recovery as the mobile path, but
                                                ' no return code records whether the component was
                                                ' removed.
                                                Dim frmGinaMgr As New frmGinaManager
                                                frmGinaMgr.ShowDialog()
                                                frmGinaMgr = Nothing
                                                ' se non li aggiungo lo disinstallo
                                                If Not CGina.SomeUsers Then
                                                    MessageBox.Show(frm_Agent_msg_error_gina_NoUser_Reboot, strProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                    If CGina.GinaUnistall() = False Then
                                                        log.Error("Non ci sono utenti e non sono riuscito a disinstallare Gina")
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Failure codes arrive negated, so the password error
                                            ' is matched against -GINA_FILE_ERROR_PWDERR.
                                            If gina_code = -CConst.GINA_FILE_ERROR_PWDERR Then
                                                'utente o password errati
                                                MsgBox(frm_Agent_msg_error_Gina_ReInstall)
                                            Else
                                                'problemi con il file gina, non trovato, disinstallato male
                                                MsgBox(frm_Agent_msg_error_gina_install)
                                            End If
                                        End If
                                    Else
                                        ' Not-defined and wrong PIN statuses end here with no
                                        ' message and retCode 0.
                                        If statoPin = CPin.PIN_NOTDEF Or statoPin = CPin.PIN_WRONG Then
                                            'questo caso non dovrebbe esistere
                                        Else
                                            If statoPin = CPin.PIN_ESCAPE Then
                                                retCode = CConst.GINA_FILE_INSTALLED_NOTINSTALLREQUIREDPIN
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                log.Error("Token NON presente")
                                ShowTrayError(frm_Agent_bln_err_token, frm_Agent_msg_error_token_absent)
                            End If
                        End If
                    ' Only Yes proceeds and No is merely logged; any other dialog result does
                    ' nothing.
                    Case CBelleno.STATO_WINDOWS_LOGIN.ATTIVA
                        'Disabilitazione LogON dopo ctrl + alt + canc
                        Dim DialogoSure As New frmSure(frm_Sure_lblText)
                        DialogoSure.ShowDialog()
                        If DialogoSure.DialogResult = Windows.Forms.DialogResult.Yes Then
                            ' The mobile uninstall offers the reboot on every Windows version,
                            ' while the branch below skips it on Vista.
                            If mnkCertificato.VersioneBelleno = Certificato.VERSIONE_BELLENO.MOBILE Then
                                Dim Ret As Integer = CMobile.uninstallGINA(Application.StartupPath)
                                ' Example: if the uninstall succeeds and the reboot is accepted,
                                ' the result is MUSTREBOOT. If the reboot is declined, it is
                                ' GINA_FILE_UNINSTALLED.
                                If Ret = CConst.GINA_FILE_ERROR_SUCCESS Then
                                    retCode = CConst.GINA_FILE_UNINSTALLED
                                    Dim frmR As New frmReboot
                                    Dim ris = frmR.ShowDialog()
                                    frmR = Nothing
                                    If ris = Windows.Forms.DialogResult.OK Then
                                        If Not (sender Is Nothing) Then
                                            sender.Close()
                                            sender = Nothing
                                        End If
                                        retCode = CConst.GINA_FILE_INSTALLED_MUSTREBOOT
                                    End If
                                Else
                                    MsgBox(frm_Agent_msg_error_gina_uninstall)
                                End If
                            Else
                                ' On failure only a message is shown and retCode stays 0.
                                If CGina.GinaUnistall() = True Then
                                    retCode = CConst.GINA_FILE_UNINSTALLED
                                    If VersioneWindows() <> "Vista" Then
                                        Dim frmR As New frmReboot
                                        Dim ris = frmR.ShowDialog()
                                        frmR = Nothing
                                        If ris = Windows.Forms.DialogResult.OK Then
                                            If Not (sender Is Nothing) Then
                                                sender.Close()
                                                sender = Nothing
                                            End If
                                            retCode = CConst.GINA_FILE_INSTALLED_MUSTREBOOT
                                        End If
                                    End If

                                Else
                                    MsgBox(frm_Agent_msg_error_gina_uninstall)
                                End If
                            End If
                        ElseIf DialogoSure.DialogResult = Windows.Forms.DialogResult.No Then
                            log.Debug("Disinstallazione Windows Logon abortita")
                        End If
                        DialogoSure.Dispose()
                End Select
            Else
                retCode = CConst.GINA_FILE_ERROR_FILE_NOT_PRIVELEDGES
            End If


        Catch ex As Exception
            ' This replaces whatever code was already set, so a late exception hides an earlier
            ' result.
            retCode = CConst.GINA_FILE_ERROR_GENERALIE
            log.Error("#1# Catturata eccezione: " & ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
        End Try



        Return retCode
    End Function

    ''' <summary>
    ''' On Vista, or when the current user already passes CheckUserRights, returns True without
    ''' prompting. Otherwise another account is requested and briefly impersonated, and its rights
    ''' decide the result.
    ''' </summary>
    Private Shared Function ImpersonificazioneAmministratore() As Boolean
        Dim ritornoImpersonifica As Boolean = False

        Dim _tmpAlias As AliasAccount = Nothing
        Try

            If UserPermission.CheckUserRights = False AndAlso Not VersioneWindows().Equals("Vista") Then
                ' These are cleared before the dialog so that credentials from an earlier call
                ' cannot carry over. AliasAccount uses whatever they hold after the dialog closes.
                newUserLoginName = ""
                newUserLoginPwd = ""
                newUserLoginDomain = ""

                Dim _frmChangeUser As New frmChangeUser()
                log.Debug("Utente Corrente:" & UserPermission.currentUserData)

                _frmChangeUser.ShowDialog()

                Try
                    ' If the constructor or BeginImpersonation throws, the inner Catch shows the
                    ' invalid-user message and the result is False.
                    _tmpAlias = New AliasAccount(newUserLoginDomain & "\" & newUserLoginName, newUserLoginPwd)
                    _tmpAlias.BeginImpersonation()
                    log.Debug("Divento: " & UserPermission.currentUserData)
                    ' Rights are checked again while impersonating, so the answer reflects the
                    ' entered account.
                    If UserPermission.CheckUserRights = False Then
                        MsgBox(frm_Change_User_wrong_user)
                        ritornoImpersonifica = False
                    Else
                        ritornoImpersonifica = True
                    End If

                Catch ex As Exception
                    ritornoImpersonifica = False
                    MsgBox(frm_Change_User_invalid_user)
                End Try

            Else
                ritornoImpersonifica = True
            End If
        Catch ex As Exception
            ' This is reached only before any assignment, so the function returns False.
            log.Error("#2# Catturata eccezione: " & ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
        Finally
            ' Impersonation is ended before returning, even after a failed BeginImpersonation.
            ' Callers therefore receive only the Boolean and keep their original identity.
            If _tmpAlias IsNot Nothing Then
                _tmpAlias.EndImpersonation()
                log.Debug("Ritorno: " & UserPermission.currentUserData)
                _tmpAlias = Nothing
            End If
        End Try
        Return ritornoImpersonifica
    End Function


End Class
End Namespace
