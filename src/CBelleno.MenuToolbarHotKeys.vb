' Drives the tray agent's context menu, its toolbar, its PIN-protected main window and its global
' hot keys. SetShowContextMenu greys or restores the menu items and the toolbar, and it defers the
' Windows-logon submenu to SetStatoMenuWindowsLogin. ShowMain checks the PIN, turns the menu off,
' shows frmBelleno modally, and turns the menu back on in its Finally. EnableToolBar and
' DisableToolBar save the toolbar choice into configMnk. CambiaPinGina and RecryptMacros move the
' logon data and the macro files from the old PIN to the new one. RegisterHotKey rebuilds
' m_hotKeys from the hot key strings in configMnk.
Imports System.IO
Imports Belleno.BellenoUtility
Imports Belleno.VisualizzazioneMessaggi
Imports Belleno.Cryptography


Partial Public Class CBelleno
    Inherits System.Windows.Forms.Form

#Region "Shortcut Manager"

    '-- Nomi degli Hot Key

#End Region

#Region "Componenti"
    ''' <summary>
    ''' Declared WithEvents so that Handles clauses elsewhere in the class can bind to the events of
    ''' these two menu items.
    ''' </summary>
    Private WithEvents m_mnuShow, m_mnuIdDigitale As MenuItem
#End Region


#Region "Routines a livello di codice"

    ''' <summary>
    ''' Enables or disables the toolbar and the menu together. Items whose display flag is off are
    ''' hidden instead of greyed, and no call here makes them visible again. For example, with
    ''' m_displayNews False, a call with False hides m_mnuDisplayNews, and a later call with True
    ''' leaves it hidden.
    ''' </summary>
    Private Sub SetShowContextMenu(ByVal bEnable As Boolean, Optional ByVal bPolling As Boolean = False)
        Try
            ' Controllo stato toolbar
            If bEnable Then
                If Not ShellWindowsHandler Is Nothing Then
                    ShellWindowsHandler.EnableToolbar()
                End If
            Else
                If Not ShellWindowsHandler Is Nothing Then
                    ShellWindowsHandler.DisableToolbar()
                End If
            End If

            ' In polling mode only the tray icon is refreshed from m_mnkState, and myToken.IsBusy
            ' is left as it was.
            If bPolling Then
                If m_mnkState Then
                    m_mnkIcon.Icon = iconDefault
                Else
                    m_mnkIcon.Icon = iconOff
                End If
                m_mnkIcon.Visible = True
            Else
                ' When the menu is disabled the token is marked busy, and when the menu is enabled
                ' it is cleared.
                If Not myToken Is Nothing Then
                    myToken.IsBusy = Not bEnable
                End If
            End If

            m_mnuShow.Enabled = bEnable
            m_mnuIdDigitale.Enabled = bEnable
            m_mnuRec.Enabled = bEnable
            m_mnuForceLogin.Enabled = bEnable
            m_mnuUtility.Enabled = bEnable
            m_mnuGina.Enabled = bEnable
            m_mnuConfigure.Enabled = bEnable
            m_mnuHelp.Enabled = bEnable
            m_mnuInstallToolbar.Enabled = bEnable
            m_mnuDisable.Enabled = bEnable

            ' Each optional item is either greyed with the rest of the menu or hidden, depending
            ' on the display flag passed on to frmBelleno in ShowMain.
            If m_displayGuida Then
                m_mnuGuida.Enabled = bEnable
            Else
                m_mnuGuida.Visible = False
            End If

            If m_displayIntro Then
                m_mnuDisplayIntro.Enabled = bEnable
            Else
                m_mnuDisplayIntro.Visible = False
            End If

            If m_displayNews Then
                m_mnuDisplayNews.Enabled = bEnable
            Else
                m_mnuDisplayNews.Visible = False
            End If

            'WinLogin
            If bEnable Then
                ' On enable, the submenu state comes from m_statoWindowsLogin. On disable, only
                ' management is greyed here, because m_mnuGina was already disabled above.
                SetStatoMenuWindowsLogin()
            Else
                m_mnuWLManagement.Enabled = bEnable

            End If

        Catch ex As Exception
            ' The exception is only logged, so a failure partway leaves the later items in their
            ' previous state.
            log.Error("#35# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the Windows-logon submenu from m_statoWindowsLogin. ASSENTE hides the
    ''' submenu and its separator. A state not listed only leaves both enabled.
    ''' </summary>
    Private Sub SetStatoMenuWindowsLogin()
        Try

            ' Both items are enabled before the state is examined. In ASSENTE they are then hidden
            ' but stay enabled. Nothing here sets Visible back to True, so once hidden they stay
            ' hidden across calls.
            m_mnuGina.Enabled = True
            m_mnuItemLine02.Enabled = True

            Select Case m_statoWindowsLogin

                Case STATO_WINDOWS_LOGIN.ATTIVA
                    ' Management is enabled only in ATTIVA and greyed out in NON_ATTIVA.
                    m_mnuWLManagement.Enabled = True
                    ' The status item offers the opposite action: in ATTIVA it shows the label
                    ' named ..._Disable, and in NON_ATTIVA the label named ..._Enable.
                    m_mnuWLStatus.Text = frm_Agent_mnu_WinLogon_Disable

                Case STATO_WINDOWS_LOGIN.NON_ATTIVA
                    m_mnuWLManagement.Enabled = False
                    m_mnuWLStatus.Text = frm_Agent_mnu_WinLogon_Enable

                Case STATO_WINDOWS_LOGIN.ASSENTE
                    m_mnuItemLine02.Visible = False
                    m_mnuGina.Visible = False
            End Select

        Catch ex As Exception
            log.Error("#36# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the PIN check with a forced reset and opens frmBelleno at nodeToOpen only on PIN_OK.
    ''' Every path, including a wrong PIN, ends in the Finally that restores the icon, m_mnkState
    ''' and the menu.
    ''' </summary>
    Private Sub ShowMain(ByVal nodeToOpen As String)
        Dim ris As Integer
        Try
            ' Set for the whole call and cleared only in the Finally.
            m_showingDB = True

            ' ****************************
            ' FORZO SEMPRE IL RESET DEL PIN
            ' ****************************
            myCPin.Reset = True

            ' The returned code alone selects the branch below. Codes not listed fall through with
            ' no action except the Finally.
            ris = myCPin.CheckPin("")

            Select Case ris
                Case CPin.PIN_OK

                    ' The menu is disabled and the icon switched off before the modal dialog, so
                    ' the tray cannot start another action while the window is up.
                    Me.SetShowContextMenu(False)
                    m_mnkIcon.Icon = iconOff
                    m_mnkState = False

                    Try
                        m_MyBellenoFrm = New frmBelleno(Me, m_displayGuida, m_displayNews, m_displayIntro)
                        m_MyBellenoFrm.NodeToOpen = nodeToOpen
                        m_MyBellenoFrm.ShowDialog()
                    Catch ex As Exception
                        log.Error("#37# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
                    Finally
                        ' m_MyBellenoFrm is non-null only while the dialog is up, even if
                        ' the constructor or ShowDialog throws.
                        m_MyBellenoFrm = Nothing
                    End Try

                    ' These run only on the PIN_OK path, even when the dialog throws, because that
                    ' exception is caught in the inner Try.
                    ReMapProcess()
                    RefreshContextMenu()

                ' Escape or an undefined PIN does nothing here; the Finally still re-enables
                ' everything.
                Case CPin.PIN_NOTDEF, CPin.PIN_ESCAPE
                Case CPin.PIN_WRONG
                    ' A wrong PIN calls CloseMe with -5. If CloseMe returns, the Finally below
                    ' still runs.
                    CloseMe(-5)
            End Select

        Catch ex As Exception
            log.Error("#37a# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
        Finally
            ' The state is forced to True on every exit, whatever it was before the call.
            m_mnkState = True
            m_showingDB = False
            Me.m_mnkIcon.Icon = iconDefault
            ' Called without polling, so myToken.IsBusy is set back to False as well.
            Me.SetShowContextMenu(True)
        End Try
    End Sub

    ''' <summary>
    ''' Saves WantTB before anything else, then creates the listener only if none exists. Unless
    ''' InfoOldMacro is already set, it looks for any macro whose application is not iexplorer and
    ''' shows frmInfoOldMacro once.
    ''' </summary>
    Private Sub EnableToolBar()
        Dim oldmacro As Boolean
        Dim i As Integer

        Try
            ' If this save throws UnauthorizedAccessException, no listener is created, no tray
            ' notice is shown and the menu text is left unchanged; only the permission message
            ' appears.
            configMnk.WantTB = True
            configMnk.SaveCryptoXML()
            If ShellWindowsHandler Is Nothing Then ShellWindowsHandler = New ShellWindowsListener()

            ' Setto e visualizzo la voce di menu
            ShowTrayInfo(strProductName, frm_Agent_ToolbarInstalled)
            Me.m_mnuInstallToolbar.Text = frm_Agent_UninstallToolbar

            oldmacro = False

            ' Se l'utente non ha indicato di non voler più visuralizzare il frmInfoOldMacro
            If Not configMnk.InfoOldMacro Then
                i = 0
                ' Stops at the first non-iexplorer macro, comparing in lower case. For example,
                ' names iexplorer, IEXPLORER and notepad set oldmacro at i = 2. With NumeroMacro =
                ' 0 the loop never runs.
                Do Until oldmacro OrElse i >= macros.NumeroMacro
                    If Not macros.ListaMacro(i).ApplicationName.ToLower.Equals("iexplorer") Then
                        oldmacro = True
                    End If
                    i += 1
                Loop

                If oldmacro Then
                    Dim formInfoOldMacro As New frmInfoOldMacro()
                    formInfoOldMacro.ShowDialog()

                    ' The user's choice is written to disk only when it is True. A False answer
                    ' leaves the flag False, so the form can appear again on the next enable.
                    configMnk.InfoOldMacro = formInfoOldMacro.NoViewForm
                    If configMnk.InfoOldMacro Then
                        configMnk.InfoOldMacro = True
                        configMnk.SaveCryptoXML()
                    End If
                End If
            End If

        Catch e As System.UnauthorizedAccessException
            ' Covers denied writes from either SaveCryptoXML call.
            log.Error("#38# Catturata eccezione: " & e.Message & vbNewLine & "Sorgente eccezione: " & e.StackTrace)
            ' The [Belleno] placeholder in the message text is replaced with the product
            ' name.
            MsgBox(msg_Main_Permission.Replace("[Belleno]", strProductName))

        Catch ex As Exception
            log.Error("#39# Catturata Eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The parameter hides the ShellWindowsHandler member, because Visual Basic names are
    ''' case-insensitive. Every use inside the method refers to the argument, which must not be
    ''' Nothing. The steps run in order, so if HideToolbar throws, the menu already reads Install
    ''' but WantTB is not saved as False.
    ''' </summary>
    Private Sub DisableToolBar(ByRef shellWindowsHandler As ShellWindowsListener)
        Try
            ' Setto e visualizzo la voce di menu
            Me.m_mnuInstallToolbar.Text = frm_Agent_InstallToolbar
            shellWindowsHandler.HideToolbar()
            ShowTrayInfo(strProductName, frm_Agent_ToolbarUninstalled)
            configMnk.WantTB = False
            configMnk.SaveCryptoXML()
        Catch e As System.UnauthorizedAccessException
            log.Error("#40# Catturata eccezione: " & e.Message & vbNewLine & "Sorgente eccezione: " & e.StackTrace)
            MsgBox(msg_Main_Permission.Replace("[Belleno]", strProductName))
        Catch ex As Exception
            log.Error("#41# Catturata Eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the logon data stored under the old PIN and writes the same text back under the new
    ''' PIN. A zero pointer or empty text leaves the logon data untouched and logs nothing.
    ''' </summary>
    Private Sub CambiaPinGina(ByVal oldPin As String, ByVal newPin As String)
        Dim size As Integer
        Dim ptr As IntPtr
        Dim datiUtente As String

        Try
            size = 20000
            ptr = IntPtr.Zero
            ptr = WindowsLogin.ReadTokenInfo(oldPin.ToCharArray, size)

            If Not (ptr.Equals(IntPtr.Zero)) Then
                datiUtente = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(ptr)

                ' Necessario modificare il nuovo PIN anche nella GINA
                If (datiUtente = "") Then
                Else
                    ' The length passed is the character count of the ANSI text read above. A -1
                    ' result is only logged, and the caller is not told.
                    If WindowsLogin.WriteTokenInfo(newPin.ToCharArray, datiUtente, datiUtente.Length) = -1 Then log.Error("CambiaPinGina - errore sGina")
                End If
            Else
            End If
        Catch ex As Exception
            log.Error("#43# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Decrypts each file with the key from oldPin and re-encrypts it with the key from myCPin.PIN,
    ''' so myCPin.PIN must already hold the new PIN. Returns True whenever no exception escapes; the
    ''' codes stored in risEncrypt do not affect the result.
    ''' </summary>
    Private Function RecryptMacros(ByVal oldPin As String, ByVal newPin As String) As Boolean
        Dim dir As DirectoryInfo
        Dim files As FileInfo()
        Dim res As Boolean
        Dim file, myData As String
        Dim risEncrypt, i As Integer
        Dim myStream() As Byte

        Try

            ' HIDELIST
            '---------
            myData = ""
            ' myData is one buffer shared by the string files, and each decrypt fills it before
            ' the matching encrypt writes it back in place.
            file = m_macroPath & "\Hidelist.dat"
            risEncrypt = DecFileInString(myData, file, mnkCertificato.EncryptedKey(oldPin))
            risEncrypt = EncStringInFile(myData, file, mnkCertificato.EncryptedKey(myCPin.PIN))


            ' FORCELIST
            '----------
            file = m_macroPath & "\Forcelist.dat"
            risEncrypt = DecFileInString(myData, file, mnkCertificato.EncryptedKey(oldPin))
            risEncrypt = EncStringInFile(myData, file, mnkCertificato.EncryptedKey(myCPin.PIN))

            ' IDENTITA'
            '----------
            myData = ""
            file = m_macroPath & "\identita.mdat"
            risEncrypt = DecFileInString(myData, file, mnkCertificato.EncryptedKey(oldPin))
            risEncrypt = EncStringInFile(myData, file, mnkCertificato.EncryptedKey(myCPin.PIN))

            ' Only the .mmnk and .mrec extensions are handled, and they are compared in lower
            ' case, so .MMNK also matches. Hidelist.dat, Forcelist.dat and identita.mdat are not
            ' processed a second time here.
            dir = New DirectoryInfo(m_macroPath)
            files = dir.GetFiles()

            For i = 0 To files.Length - 1
                Select Case files(i).Extension.ToLower
                    Case ".mmnk"
                        ' MACRO
                        risEncrypt = DecFileInString(myData, files(i).FullName, mnkCertificato.EncryptedKey(oldPin))
                        risEncrypt = EncStringInFile(myData, files(i).FullName, mnkCertificato.EncryptedKey(myCPin.PIN))
                    Case ".mrec"
                        ' CAPTURE
                        myStream = Nothing
                        ' Capture files go through the byte routines instead of the string ones.
                        risEncrypt = DecFileInByte(myStream, files(i).FullName, mnkCertificato.EncryptedKey(oldPin))
                        risEncrypt = EncByteInFile(myStream, files(i).FullName, mnkCertificato.EncryptedKey(myCPin.PIN))
                        myStream = Nothing
                End Select
            Next
            res = True
        Catch ex As Exception
            ' An exception stops the pass midway. Files already processed use the new key, while
            ' later ones keep the old key.
            log.Error("#44# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)

            res = False
        End Try
        Return res
    End Function

#End Region

#Region "GESTIONE DEGLI HOT KEYS"

    ' definizione dei metodi che saranno registrati

    Private Sub RegisterHotKey(ByVal enabled As Boolean)
        ' With True, subscribes the handler and rebuilds m_hotKeys as the two fixed play keys plus
        ' the configured start- and stop-record keys. With False, unsubscribes the handler and
        ' empties the list.
        Dim aHotKey As HotKey

        Try
            If enabled Then
                ' Each True call adds another subscription, so two True calls without a False in
                ' between leave the handler subscribed twice.
                AddHandler HotKeyPressed, New HotKeyPressedEventHandler(AddressOf HotKey_Pressed)
                ' Clearing first keeps keys from an earlier call out of the new list.
                m_hotKeys.Clear()

                ' START AND STOP PLAY
                aHotKey = New HotKey(HK_START_PLAY, Keys.Up, HotKey.HotKeyModifiers.MOD_CONTROL Or HotKey.HotKeyModifiers.MOD_SHIFT)
                m_hotKeys.Add(aHotKey)
                aHotKey = New HotKey(HK_STOP_PLAY, Keys.Down, HotKey.HotKeyModifiers.MOD_CONTROL Or HotKey.HotKeyModifiers.MOD_SHIFT)
                m_hotKeys.Add(aHotKey)

                ' START RECORD
                Select Case (configMnk.HotKeyStartRec)
                    ' The configured text must match one of these strings exactly. For example,
                    ' ALT + F5 gives Keys.F5 with MOD_ALT, and ALT + CTRL + F4 gives Keys.F4 with
                    ' MOD_ALT Or MOD_CONTROL.
                    Case "CTRL + SHIFT + SX"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.Left, HotKey.HotKeyModifiers.MOD_CONTROL Or HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "CTRL + SHIFT + DX"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.Right, HotKey.HotKeyModifiers.MOD_CONTROL Or HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "ALT + F5"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F5, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "ALT + F6"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F6, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "ALT + F7"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F7, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "ALT + F8"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F8, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "ALT + F9"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F9, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "ALT + F10"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F10, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "SHIFT + F8"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F8, HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "SHIFT + F9"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F9, HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "SHIFT + F10"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F10, HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "SHIFT + F11"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F11, HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "ALT + CTRL + F4"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F4, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F5"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F5, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F6"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F6, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F7"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F7, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F8"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F8, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F9"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F9, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F10"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F10, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F11"
                        aHotKey = New HotKey(HK_START_RECORD, Keys.F11, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case Else
                        ' When this branch is reached, the two play keys have already been added.
                        MsgBox(frm_Agent_msg_error_register_hotkey, MsgBoxStyle.Critical)
                        SetStatus(False)
                        ShowTrayError(frm_Agent_bln_err_hotkey_title, frm_Agent_bln_err_hotkey_msg)
                        ' SetStatus(False) has emptied m_hotKeys: no key is added after it.
                        Exit Sub

                End Select
                m_hotKeys.Add(aHotKey)

                ' STOP RECORD

                Select Case (configMnk.HotKeyStopRec)
                    ' Same table as start record. Nothing here checks that the start and stop
                    ' strings differ.
                    Case "CTRL + SHIFT + SX"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.Left, HotKey.HotKeyModifiers.MOD_CONTROL Or HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "CTRL + SHIFT + DX"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.Right, HotKey.HotKeyModifiers.MOD_CONTROL Or HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "ALT + F5"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F5, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "ALT + F6"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F6, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "ALT + F7"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F7, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "ALT + F8"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F8, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "ALT + F9"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F9, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "ALT + F10"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F10, HotKey.HotKeyModifiers.MOD_ALT)
                    Case "SHIFT + F8"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F8, HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "SHIFT + F9"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F9, HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "SHIFT + F10"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F10, HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "SHIFT + F11"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F11, HotKey.HotKeyModifiers.MOD_SHIFT)
                    Case "ALT + CTRL + F4"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F4, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F5"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F5, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F6"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F6, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F7"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F7, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F8"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F8, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F9"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F9, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F10"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F10, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    Case "ALT + CTRL + F11"
                        aHotKey = New HotKey(HK_STOP_RECORD, Keys.F11, HotKey.HotKeyModifiers.MOD_ALT Or HotKey.HotKeyModifiers.MOD_CONTROL)
                    ' Unlike the start-record branch, this path shows no tray error.
                    Case Else
                        MsgBox(frm_Agent_msg_error_register_hotkey, MsgBoxStyle.Critical)
                        SetStatus(False)
                        Exit Sub
                End Select

                m_hotKeys.Add(aHotKey)

            Else
                ' A new delegate for the same method removes one matching subscription.
                RemoveHandler HotKeyPressed, New HotKeyPressedEventHandler(AddressOf HotKey_Pressed)
                m_hotKeys.Clear()
            End If
        Catch ex As Exception
            ' Any exception gets the same message, status change and tray error as an unknown
            ' start-record string.
            MsgBox(frm_Agent_msg_error_register_hotkey, MsgBoxStyle.Critical)
            SetStatus(False)
            ShowTrayError(frm_Agent_bln_err_hotkey_title, frm_Agent_bln_err_hotkey_msg)
        End Try

    End Sub

#End Region

End Class
