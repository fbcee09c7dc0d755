' Shows the program's settings form, filling its controls from configMnk and from the per-user
' Windows Run registry key, and writing the user's choices back. The pin timeout, active-monitor
' timeout, IE URL option and language are written to configMnk as soon as their own button,
' checkbox or combo acts. The hotkeys, playback speed, startup entry and save-on-web flag are
' written only by the Close button. btnClose starts disabled and is enabled by the validation
' handlers. SetupModified becomes True only when the hotkeys pass the Close button's check.
Imports Belleno.Security
Imports Microsoft.Win32

Public Class frmSetup
    Inherits System.Windows.Forms.Form
    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' A value in milliseconds, used only as an exclusive lower bound once divided by 1000 in
    ''' btnPin_Click.
    ''' </summary>
    Const DEFAULT_MIN_PIN_TIMEOUT = 2999
    ''' <summary>
    ''' Set to True only by btnClose_Click after valid hotkeys, so callers can read SetupModified
    ''' after the form closes to learn whether the settings were accepted.
    ''' </summary>
    Private m_bModified As Boolean = False

    Public Property SetupModified() As Boolean
        Get
            Return m_bModified
        End Get
        Set(ByVal Value As Boolean)
            m_bModified = Value
        End Set
    End Property

    Private Sub frmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Main.icoForm

        ' Each image is looked up by resource name at size 32 in the layout selected by
        ' configMnk.IconStyle.
        picHotKey.Image = Belleno.CImage.GetResourceImageFromLayout("keys_config", 32, configMnk.IconStyle)
        picIEUrlExpire.Image = Belleno.CImage.GetResourceImageFromLayout("user_next", 32, configMnk.IconStyle)
        picLanguages.Image = Belleno.CImage.GetResourceImageFromLayout("web_development", 32, configMnk.IconStyle)
        picProcess.Image = Belleno.CImage.GetResourceImageFromLayout("door_ok", 32, configMnk.IconStyle)
        picSpeed.Image = Belleno.CImage.GetResourceImageFromLayout("plan5c", 32, configMnk.IconStyle)
        picTimerPin.Image = Belleno.CImage.GetResourceImageFromLayout("time_sheet", 32, configMnk.IconStyle)

        Call Localize()

        Dim i As Integer
        ' From here on, a runtime error in Load skips to the next statement, so one failing
        ' control does not stop the others from being filled.
        On Error Resume Next
        Dim aLangList As ArrayList
        aLangList = CLocalizzazione.GetLanguages
        cmbLanguages.Items.Clear()
        If Not aLangList Is Nothing Then
            For i = 0 To aLangList.Count - 1
                If Not aLangList.Item(i) Is Nothing Then
                    cmbLanguages.Items.Add(aLangList.Item(i))
                End If
            Next
        Else
            ' When no language list comes back, this single entry is the only choice offered.
            cmbLanguages.Items.Add("italian")
        End If

        ' The current language is selected by matching text, and Text is left unchanged if nothing
        ' matches. Selecting it raises SelectedValueChanged, but that handler sees the same
        ' language and does not reload.
        For i = 0 To cmbLanguages.Items.Count - 1
            If cmbLanguages.Items(i) = configMnk.CurrentLanguage Then
                cmbLanguages.Text = CType(cmbLanguages.Items(i), String)
            End If
        Next

        ' The setting is stored in milliseconds and shown in seconds. For example, 5000 shows as
        ' "5" and 2500 as "2.5".
        txtPin.Text = CStr(configMnk.PinTimeOut / 1000)
        txtAMTimeout.Text = CStr(configMnk.ActiveMonitorTimeOut)
        ' The trackbar runs opposite to SpeedFactor. For example, SpeedFactor 3 gives value 7, and
        ' btnClose_Click stores 10 - 7 = 3 back.
        TrackBar1.Value = 10 - configMnk.SpeedFactor
        ' Close stays disabled until a validation or change handler enables it.
        btnClose.Enabled = False
        chkIEUrlExpire.Checked = configMnk.ExpireIE
        cmbStartREC.Text = configMnk.HotKeyStartRec
        cmbStopRec.Text = configMnk.HotKeyStopRec
        chkSaveOnWeb.Enabled = True
        gbSaveOnWeb.Enabled = True
        chkSaveOnWeb.CheckState = CheckedSaveOnWeb()
        ' On the mobile version the startup group is hidden and its checkbox is not read from the
        ' registry.
        If mnkCertificato.VersioneBelleno.Equals(Certificato.VERSIONE_BELLENO.MOBILE) Then
            GroupBox2.Visible = False
        Else
            chkStartUpWindows.CheckState = CheckedStartUP()

        End If

        aLangList = Nothing
    End Sub

    ''' <summary>
    ''' Reassigns every caption from the localized strings. It is called from Load and again after a
    ''' language change.
    ''' </summary>
    Public Sub Localize()
        Me.Text = frm_Agent_mnu_Setup
        lblHotKeys.Text = frm_Setup_lbl_Hotkeys
        lblStartRec.Text = frm_Setup_lbl_Start_Rec
        lblStopRec.Text = frm_Setup_lbl_Stop_Rec
        lblTimerPin.Text = frm_Setup_lbl_Timer_Pin
        lblProcess.Text = frm_Setup_lbl_Timer_Process
        lblLanguage.Text = frm_Setup_lbl_language
        btnPin.Text = frm_Setup_btn_Pin
        btnActiveMonitor.Text = frm_Setup_btn_Active_Monitor
        chkIEUrlExpire.Text = frm_Setup_chk_IE_URL_Expire
        lblPlaybackSpeed.Text = frm_Setup_lbl_playback_speed
        lblSlow.Text = frm_Setup_lbl_slow_speed
        lblNormal.Text = frm_Setup_lbl_normal_speed
        lblFast.Text = frm_Setup_lbl_fast_speed
        btnClose.Text = frm_Setup_btn_Close
        btnAnnulla.Text = frm_Setup_btn_Annulla
        ' The "[Belleno]" placeholder in the localized text becomes the product name.
        chkStartUpWindows.Text = frm_Setup_chk_StartUpWindows.Replace("[Belleno]", strProductName)
        chkSaveOnWeb.Text = frm_Setup_chk_SaveOnWeb
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Hotkeys are accepted only when both are non-empty and different. Close() does not end
        ' this method, so the startup and save-on-web steps below still run on both paths.
        Try
            '--------------------------------------------------------------
            'FACCIO IL CHECK SE I TASTIDI DI START E STOP SONO DIVERSI------
            '--------------------------------------------------------------
            If (cmbStartREC.Text <> "" And cmbStopRec.Text <> "" And cmbStartREC.Text <> cmbStopRec.Text) Then
                configMnk.HotKeyStartRec = cmbStartREC.Text
                configMnk.HotKeyStopRec = cmbStopRec.Text
                configMnk.SpeedFactor = CShort(10 - TrackBar1.Value)
                m_bModified = True
                Close()
            Else
                MsgBox(frm_Setup_msg_err_hotkey)
                btnClose.Enabled = False
            End If

            ' The existing Run value is compared with the checkbox, and the registry is written
            ' only when they differ. Checked to unchecked deletes the value, while unchecked to
            ' checked stores the path of belleno.exe in the startup folder.
            If (CheckedStartUP() = CheckState.Checked And chkStartUpWindows.CheckState = CheckState.Checked) Then

            ElseIf (CheckedStartUP() = CheckState.Checked And chkStartUpWindows.CheckState = CheckState.Unchecked) Then
                Dim startupKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
                startupKey.DeleteValue("Belleno")
                startupKey.Close()
            ElseIf (CheckedStartUP() = CheckState.Unchecked And chkStartUpWindows.CheckState = CheckState.Checked) Then
                Dim val As String = Application.StartupPath & "\belleno.exe"
                Dim startupKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
                startupKey.SetValue("Belleno", val)
                startupKey.Close()
            ElseIf (CheckedStartUP() = CheckState.Unchecked And chkStartUpWindows.CheckState = CheckState.Unchecked) Then

            End If

            configMnk.SaveOnSubmit = chkSaveOnWeb.Checked

        Catch ex As Exception
            ' Any exception is logged with its message and stack trace, and the form stays open as
            ' it is.
            log.Error("#1# Catturata Eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Sub btnPin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPin.Click
        If txtPin.Text <> "" Then
            ' The entry is a number of seconds and must lie strictly between 2.999 and
            ' 2147483.647. The smallest whole entry is 3, stored as 3000 ms. The upper bound keeps
            ' the millisecond value within Int32; a longer or pasted non-numeric entry is refused.
            If IsNumeric(txtPin.Text) AndAlso ((DEFAULT_MIN_PIN_TIMEOUT / 1000) < CDbl(txtPin.Text) And CDbl(txtPin.Text) < (Integer.MaxValue / 1000)) Then
                ' For example, "7" is stored as 7000. The value goes to configMnk at once, so
                ' Cancel does not undo it.
                configMnk.PinTimeOut = CInt((CDbl(txtPin.Text) * 1000))
                txtPin.ForeColor = Color.Green
                btnClose.Enabled = True
            Else
                txtPin.ForeColor = Color.Red
            End If
        End If
    End Sub

    Private Sub btnActiveMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActiveMonitor.Click
        If txtAMTimeout.Text <> "" Then
            ' The entry must be a number that fits in an Integer and is not 0.
            If IsNumeric(txtAMTimeout.Text) AndAlso ((Integer.MinValue < CDbl(txtAMTimeout.Text) And CDbl(txtAMTimeout.Text) < Integer.MaxValue) And CDbl(txtAMTimeout.Text) <> 0) Then
                ' Typing allows digits only, so the text converts to a whole number. It is also
                ' applied to configMnk at once.
                configMnk.ActiveMonitorTimeOut = CInt(txtAMTimeout.Text)
                txtAMTimeout.ForeColor = Color.Green
                btnClose.Enabled = True
            Else
                txtAMTimeout.ForeColor = Color.Red
            End If
        End If
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        ' Closes without setting m_bModified. Values already applied by the pin, monitor, IE and
        ' language handlers remain in configMnk.
        Close()
    End Sub

    Private Sub txtPin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPin.KeyPress
        ' The characters between '/' and ':' are the digits 0 to 9. Only these and Backspace are
        ' let through, so a decimal point or minus sign cannot be typed.
        If (e.KeyChar > "/"c And e.KeyChar < ":"c) Or e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtAMTimeout_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAMTimeout.KeyPress
        ' In VB, And binds tighter than Or, so this accepts the same keys as the txtPin filter.
        If e.KeyChar > "/"c And e.KeyChar < ":"c Or e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Reports whether the Run key holds the startup value. It is read once at load and re-read for
    ''' each branch test in btnClose_Click.
    ''' </summary>
    Private Function CheckedStartUP() As CheckState
        ' CStr of a missing value gives "", so an absent "Belleno" entry reads as Unchecked.
        Dim startupKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run\", False)
        Dim sValue As String = CStr(startupKey.GetValue("Belleno"))
        If (sValue <> "") Then
            CheckedStartUP = CheckState.Checked
        Else
            CheckedStartUP = CheckState.Unchecked
        End If
        startupKey.Close()
    End Function

    Private Function CheckedSaveOnWeb() As CheckState
        If configMnk.SaveOnSubmit Then Return CheckState.Checked
        Return CheckState.Unchecked
    End Function

    Private Sub chkIEUrlExpire_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIEUrlExpire.Click
        btnClose.Enabled = True
        ' Written to configMnk immediately rather than on Close.
        configMnk.ExpireIE = chkIEUrlExpire.Checked
    End Sub

    Private Sub cmbStartREC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStartREC.SelectedIndexChanged
        ' Close is enabled only when both hotkeys are non-empty and different, the same rule
        ' btnClose_Click checks.
        If cmbStartREC.Text <> "" Then
            If cmbStopRec.Text.Equals(cmbStartREC.Text) Then
                btnClose.Enabled = False
            ElseIf cmbStopRec.Text = "" Then
                btnClose.Enabled = False
            Else
                btnClose.Enabled = True
            End If
        Else
            btnClose.Enabled = False
        End If

    End Sub

    Private Sub cmbStopRec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStopRec.SelectedIndexChanged
        ' Same rule as the start-hotkey handler, with the roles of the two combos swapped.
        If cmbStopRec.Text <> "" Then
            If cmbStartREC.Text.Equals(cmbStopRec.Text) Then
                btnClose.Enabled = False
            ElseIf cmbStartREC.Text = "" Then
                btnClose.Enabled = False
            Else
                btnClose.Enabled = True
            End If
        Else
            btnClose.Enabled = False
        End If
    End Sub

    Private Sub cmbLanguages_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLanguages.SelectedValueChanged
        If cmbLanguages.Text <> "" Then
            ' This guard skips the reload when the selection already equals the current language,
            ' as happens when Load selects it.
            If (cmbLanguages.Text <> configMnk.CurrentLanguage) Then
                Dim strKey As String
                Dim strLanguage As String
                configMnk.CurrentLanguage = cmbLanguages.Text
                'GESTIONE DA HYPERCHECKIT
                Dim regkSoftomate As RegistryKey
                strKey = "Software\Softomate\hypercheckit"
                ' OpenSubKey returns Nothing for a missing key, so the language value is written
                ' only into a key that already exists.
                regkSoftomate = Registry.CurrentUser.OpenSubKey(strKey, True)
                If Not regkSoftomate Is Nothing Then
                    strLanguage = configMnk.CurrentLanguage
                    regkSoftomate.SetValue("language", strLanguage)
                    regkSoftomate.Close()
                End If

                ' The new language is loaded first; Localize then reassigns the captions and
                ' Refresh repaints the form.
                CLocalizzazione.LoadLanguage(configMnk.CurrentLanguage, False)

                Localize()
                Me.Refresh()
            End If
        Else

        End If
    End Sub

End Class
