' Handles the form's hotkeys and timer ticks that drive macro recording, automatic login into
' recognised application windows, periodic update checks and a check that the startup drive is
' still present. StartTimers and StopTimers use m_timerState to start and stop the active-window
' monitor and the process watchdog together. The tick handlers that stop these timers for a login
' start them again afterwards. The active-monitor tick asks AutoCheck for a matching window and,
' when a token is in use, checks it. It then collects candidate macros, lets the user choose when
' several match, and passes the chosen index to AutoLogin. The live-update tick queries a web
' service, runs a helper process to download, and on its exit offers to install, which closes the
' form; LoadMapProcess and the two ReMapProcess overloads build, rebuild or extend m_mnkProcesses
' while carrying loginDone flags over.
Imports System.Runtime.InteropServices 'DLL Wrapping
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Resources
Imports System.Security.Principal
Imports System.Security.Cryptography
Imports System.Net
Imports mshtml
Imports Belleno.Sistema.Utility
Imports log4net
Imports Microsoft.Win32

Partial Public Class CBelleno
    Inherits System.Windows.Forms.Form

    'Costanti
    'Default 12 ore in milli secondi = 43200000

    'Hotkeys

    'Dichiarazione variabili globali e costanti

    'Gestione dell'invio del Log
    'Gestione dell'aggiornamento

    Private Sub HotKey_Pressed(ByVal sender As Object, ByVal e As HotKeyPressedEventArgs)
        ' Hotkeys are ignored entirely while m_mnkState is false, and any exception is logged and
        ' swallowed rather than leaving the handler.
        Try
            If m_mnkState Then 'Se è in funzione
                Dim msg As String = String.Format("HotKey Pressed:" & ControlChars.CrLf & _
                                                  "Name: {0} " & ControlChars.CrLf & _
                                                  "KeyCode: {1}" & ControlChars.CrLf & _
                                                  "Modifiers: {2}", _
                                                  e.HotKey.Name, _
                                                  e.HotKey.KeyCode.ToString, _
                                                  e.HotKey.Modifiers.ToString)
                log.Debug(msg)

                ' Dispatch is by the hotkey's Name, so a hotkey with any other name falls through
                ' to Case Else and does nothing.
                Select Case e.HotKey.Name
                    Case HK_START_RECORD
                        If Not RecPlay1.IsBusy Then 'Se non sta facendo altri azioni, avvia la registrazione
                            RegisterHotKey(False) 'registro tutti gli Hk... evita eccezzione "Hot key già in uso ... ;)
                            RegisterHotKey(True) 'registro solo quelli vecchi,
                            StartRecord()
                        End If
                    Case HK_STOP_RECORD
                        ' DoEvents lets queued window messages be processed before the recording
                        ' is stopped.
                        Application.DoEvents()
                        If RecPlay1.IsRecording Then StopRecord()
                        ' A recording begun by the forced-recording path is marked
                        ' REGISTRAZIONE_IN_CORSO, and stopping it returns the forced mode to
                        ' NESSUNA.
                        If m_forzatura = TIPO_FORZATURA.REGISTRAZIONE_IN_CORSO Then
                            m_forzatura = TIPO_FORZATURA.NESSUNA
                        End If
                    Case HK_BREAK_RECORD
                        RegisterESCKey(False) 'disattivo il tasto ESC
                        ' Break cancels whatever forced mode is pending. From the start-record or
                        ' login state it shows the tray icon again and resumes the monitor timers;
                        ' from the in-progress state it stops an active recording. In every branch
                        ' m_forzatura ends as NESSUNA.
                        If m_forzatura = TIPO_FORZATURA.REGISTRAZIONE_INIZIO OrElse _
                           m_forzatura = TIPO_FORZATURA.LOGIN Then
                            m_mnkIcon.Visible = True
                            StartTimers()
                        End If
                        If m_forzatura = TIPO_FORZATURA.REGISTRAZIONE_IN_CORSO Then
                            If RecPlay1.IsRecording Then StopRecord()
                        End If

                        m_forzatura = TIPO_FORZATURA.NESSUNA

                    Case HK_HALT
                        ' Halt is sent only while RecPlay1 reports busy.
                        If RecPlay1.IsBusy Then RecPlay1.Halt()
                    Case Else

                End Select
            End If
        Catch ex As System.Exception
            log.Error("#45# Catturata eccezione: " & ex.Message & vbCrLf & _
                                "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Re-registers the hotkeys through the two RegisterHotKey calls, then, when status is true,
    ''' adds an Escape hotkey named HK_BREAK_RECORD to m_hotKeys; with status false nothing is added
    ''' after the re-registration.
    ''' </summary>
    Private Sub RegisterESCKey(ByVal status As Boolean)

        'Gestisce la registrazione e deregistrazione dell' HK del BREAK_RECORD (stop registrazione)
        Dim tmpHkESC As New HotKey(HK_BREAK_RECORD, Keys.Escape)

        RegisterHotKey(False) 'registro tutti gli Hk... evita eccezzione "Hot key già in uso ... ;)
        RegisterHotKey(True) 'registro solo quelli vecchi,


        If status Then
            m_hotKeys.Add(tmpHkESC)
        Else
        End If
    End Sub

#Region " CODICE RELATIVO AL CONTROLLO DI PROCESSI ATTIVI (Sistema di riconoscimento della/delle Macro da utilizzare) "


    ''' <summary>
    ''' Starts the watchdog and the active-window monitor only when the agent is on and m_timerState
    ''' says they are stopped, so repeated calls, such as the one in the monitor tick's Finally, do
    ''' nothing. The toolbar is enabled only when a ShellWindowsHandler exists. On an exception the
    ''' flag is reset to False so a later call tries again.
    ''' </summary>
    Private Sub StartTimers()
        Try
            If (m_mnkState = True) AndAlso (m_timerState = False) Then
                m_timerCheckProc.Start()
                If Not main.ShellWindowsHandler Is Nothing Then main.ShellWindowsHandler.EnableToolbar()
                m_timerActiveMonitor.Start()
                m_timerState = True
                Debug.WriteLine("## Start timers - thread: " & Threading.Thread.CurrentThread.Name)
            End If
        Catch ex As System.Exception
            log.Error("#46# Catturata Eccezione: " & ex.Message & vbCrLf & _
                              "Sorgente eccezione: " & ex.StackTrace)
            m_timerState = False
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of StartTimers: it clears m_timerState first, then disables both timers and the
    ''' toolbar, and a call while already stopped does nothing. On an exception the flag goes back
    ''' to True, so a later StartTimers call will skip starting.
    ''' </summary>
    Private Sub StopTimers()
        Try
            If m_timerState Then
                m_timerState = False
                m_timerActiveMonitor.Enabled = False
                m_timerCheckProc.Enabled = False
                If Not main.ShellWindowsHandler Is Nothing Then main.ShellWindowsHandler.DisableToolbar()
                Debug.WriteLine("## Stop timers - thread: " & Threading.Thread.CurrentThread.Name)
            End If
        Catch ex As System.Exception
            log.Error("#47# Catturata Eccezione: " & ex.Message & vbCrLf & _
                                 "Sorgente eccezione: " & ex.StackTrace)
            m_timerState = True
        End Try
    End Sub

#End Region

#Region " TIMERS "

    ''' <summary>
    ''' Per tick, looks for a window that a macro applies to and, if found, runs the token check and
    ''' login with the timers paused.
    ''' </summary>
    Private Sub timerActiveMonitor_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_timerActiveMonitor.Tick
        Dim arrList As ArrayList
        Dim arrListNomi As ArrayList

        ' Runs only when main.myCPin is idle, the agent is on, and either the token was accepted
        ' or no token is in use.
        If Not main.myCPin.Busy AndAlso m_mnkState AndAlso (m_bRightToken OrElse Not m_tokenIsPresent) Then
            'Se non sta facendo nient'altro...
            Dim wnd As EnumWindowsItem = Nothing
            Dim autoProc, selectedIndex As Integer
            Dim ret As Boolean = True

            Try
                ' The value -1 means no macro chosen. It stays -1 when the selection dialog is not
                ' confirmed or FoundMacros finds nothing, and AutoLogin receives it as is.
                selectedIndex = -1

                'Verifica della macro presente
                autoProc = AutoCheck(wnd)

                ' Only a positive AutoCheck result starts the login flow; Busy is tested again
                ' after the search, and wnd is then handed on to FoundMacros.
                If Not main.myCPin.Busy AndAlso autoProc > 0 Then

                    ' Pausing the timers keeps further ticks out of this flow while dialogs and
                    ' the login run; the Finally starts them again.
                    StopTimers()

                    ret = True

                    If m_tokenIsPresent Then
                        ' With a token in use, the token must open and the certificate serial must
                        ' pass CheckSerialNumber before any login happens; otherwise ret stays
                        ' False.
                        ret = main.myToken.Open()
                        If ret Then
                            If Security.Certificates.CheckSerialNumber(main.mnkCertificato("serial")) Then
                                ret = True
                            Else
                                ret = False
                                ' m_bAlreadyWrong and m_bAlreadyAbsent let each tray error show
                                ' only while its flag is still false; this method sets the flags
                                ' but never clears them.
                                If Not m_bAlreadyWrong Then
                                    ShowTrayError(frm_Agent_bln_err_token, _
                                         frm_Agent_msg_error_Bad_user.Replace("[Belleno]", main.strProductName))
                                    m_bAlreadyWrong = True
                                End If
                            End If
                        Else
                            log.Error("Token NON presente")

                            SetShowContextMenu(False, True)
                            If Not m_bAlreadyAbsent Then
                                ShowTrayError(frm_Agent_bln_err_token, frm_Agent_msg_error_token_absent)
                                m_bAlreadyAbsent = True
                            End If

                        End If

                    End If

                    ' When the token check fails no login is made; the Finally below starts the
                    ' timers again, so monitoring goes on.
                    If ret Then

                        ' Without the Smart Panel (WantTB off) there is no handler.
                        If Not main.ShellWindowsHandler Is Nothing Then main.ShellWindowsHandler.DisableToolbar()

                        ' FoundMacros fills arrList with indexes into m_mnkProcesses and
                        ' arrListNomi with the matching names for the dialog.
                        arrList = New ArrayList
                        arrListNomi = New ArrayList

                        FoundMacros(wnd, autoProc, arrList, arrListNomi)

                        ' With several candidates the user picks one, and every candidate is then
                        ' marked loginDone whatever the dialog returned. With exactly one, its
                        ' index is used directly, and with none, selectedIndex stays -1.
                        If arrList.Count > 1 Then
                            Dim IdxMacroSel As Integer
                            Dim frm As New frmSceltaMacro
                            frm.ListaIndiciMacro = arrList
                            frm.ListaNomiMacro = arrListNomi

                            ' ShowDialog blocks this tick until the form closes; only an OK result
                            ' takes IndexMacro.
                            frm.ShowDialog()

                            If frm.DialogResult = DialogResult.OK Then
                                selectedIndex = frm.IndexMacro

                            ElseIf frm.DialogResult = DialogResult.Abort Then
                            End If

                            frm = Nothing
                            For IdxMacroSel = 0 To arrList.Count - 1
                                m_mnkProcesses(CInt(arrList(IdxMacroSel))).loginDone = True
                            Next
                        ElseIf arrList.Count = 1 Then
                            selectedIndex = CInt(arrList(0))
                        End If

                        ' AutoLogin is called even when selectedIndex is still -1.
                        AutoLogin(selectedIndex)
                    End If

                End If
            Catch ex As Exception
                log.Error("#48# Catturata Eccezione: " & ex.Message & vbCrLf & _
                                               "Sorgente eccezione: " & ex.StackTrace)
            Finally
                ' The timers stopped above start again after a refused token or an error too;
                ' when they were not stopped this does nothing.
                StartTimers()
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Watchdog: when this process reports it is not responding, it halts recording or playback and
    ''' cycles the monitor timers. If the check throws, the error is logged, the main.strPerfmonUrl
    ''' page is opened in the browser and the form closes with code -2.
    ''' </summary>
    Private Sub timerCheckProc_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_timerCheckProc.Tick
        Try
            Dim prc As Process = Process.GetCurrentProcess
            If prc.Responding Then

            Else
                RecPlay1.Halt()
                StopTimers()
                ' StopTimers then StartTimers restarts both monitor timers; StartTimers acts only
                ' if m_mnkState is still true.
                StartTimers()
            End If
        Catch ex As System.Exception
            log.Error("#49# Catturata eccezione: " & ex.Message & vbCrLf & _
                              "Sorgente eccezione: " & ex.StackTrace)
            IE.IEUtility.ApriBrowser(main.strPerfmonUrl)


            CloseMe(-2)
        End Try

    End Sub

    ''' <summary>
    ''' Runs a forced action once per enabling: the timer turns itself off first, then acts on
    ''' m_forzatura. A pending start-record becomes in-progress only when RecPlay1 is idle;
    ''' otherwise the mode stays REGISTRAZIONE_INIZIO with the timer off.
    ''' </summary>
    Private Sub timerForzatura_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_timerForzatura.Tick
        Try
            Dim lastProc As Integer

            m_timerForzatura.Enabled = False
            m_timerForzatura.Stop()
            Select Case m_forzatura
                Case TIPO_FORZATURA.REGISTRAZIONE_INIZIO
                    If Not RecPlay1.IsBusy Then
                        m_forzatura = TIPO_FORZATURA.REGISTRAZIONE_IN_CORSO
                        StartRecord()
                    End If
                Case TIPO_FORZATURA.LOGIN
                    m_forzatura = TIPO_FORZATURA.NESSUNA

                    ' A non-negative index is logged into with the timers paused around AutoLogin.
                    ' The value -1 shows a tray error and resets the icon; any value below -2
                    ' matches no case and leaves the timers as they were.
                    lastProc = GetCurrentWinProcessIndex()
                    Select Case lastProc
                        Case Is >= 0 'OK lastproc
                            StopTimers()
                            AutoLogin(lastProc)
                            StartTimers()
                        Case -1
                            ShowTrayError(frm_Agent_bln_err_login_force_title, frm_Agent_bln_err_login_force_msg)
                            m_mnkIcon.Icon = iconDefault 'goblu
                            StartTimers()

                        Case -2 'GIA LOGGATO NON FARE NIENTE
                            StartTimers()
                    End Select

            End Select
        Catch ex As System.Exception
            log.Error("#50# Catturata eccezione: " & ex.Message & vbCrLf & _
                            "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Sub


#Region " LIVE UPDATE "

    ''' <summary>
    ''' The interval is reset to DEFAULT_CHECK_FOR_UPDATE on every tick and dropped to 10000 ms in
    ''' the Catch. So a failed check is repeated after 10 seconds and a completed one after the
    ''' default.
    ''' </summary>
    Private Sub timerLiveUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_timerLiveUpdate.Tick
        Dim updateFile As String
        Dim currentVersion As String
        Dim versionString As String

        Try
            'Default 12 ore in milli secondi = 43200000
            m_timerLiveUpdate.Interval = DEFAULT_CHECK_FOR_UPDATE

            ' Trial copies send an empty current version. Other copies send the application
            ' version cut at the first " - ", so "X - Y" becomes "X".
            If mnkCertificato.VersioneBelleno.Equals(Security.Certificato.VERSIONE_BELLENO.TRIAL) Then
                versionString = "Trial"
                currentVersion = ""
            Else
                currentVersion = main.strApplicationVersion
                If currentVersion.IndexOf(" - ") > -1 Then currentVersion = currentVersion.Substring(0, currentVersion.IndexOf(" - "))

                ' The edition string is Office or Mobile, or empty for any other edition, with
                ' _Vista appended when VersioneWindows reports Vista; an Office copy there sends
                ' Office_Vista.
                Select Case mnkCertificato.VersioneBelleno
                    Case Security.Certificato.VERSIONE_BELLENO.OFFICE
                        versionString = "Office"
                    Case Security.Certificato.VERSIONE_BELLENO.MOBILE
                        versionString = "Mobile"
                    Case Else
                        versionString = ""
                End Select

                If Sistema.Utility.VersioneWindows().Equals("Vista") Then versionString &= "_Vista"
            End If

            ' Waits, polling once a second, while m_bSendingLog is set, then holds
            ' m_bCheckingUpdate true until the Finally clears it.
            While m_bSendingLog
                System.Threading.Thread.Sleep(1000)
            End While
            m_bCheckingUpdate = True

            log.Info("Inizio verifica aggiornamenti")

            ' Server certificates are checked by CPolicy20.ValidateCertificate.
            ' ServicePointManager's callback is process-wide, so it also applies to every later
            ' HTTPS request.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf CPolicy20.ValidateCertificate


            Dim wsUpdate As New wsUpdater.Updater()
            ' An empty result means no update. A Nothing result throws on Equals and ends in the
            ' Catch with the 10-second retry.
            updateFile = wsUpdate.CheckUpdate(versionString, currentVersion)

            ' A returned name that fails IsUpdateFileName is treated as no update, so only a bare
            ' file name reaches the paths and command lines built below.
            If Not updateFile.Equals("") AndAlso Not IsUpdateFileName(updateFile) Then
                log.Warn("Nome file di aggiornamento non valido: " & updateFile)
                updateFile = ""
            End If

            Application.EnableVisualStyles()
            Application.DoEvents()

            If Not updateFile.Equals("") Then
                ' A file already in UAB means an earlier download ended without install. The exit
                ' handler is then called directly with the file name as sender, which it treats as
                ' a successful download.
                If File.Exists(Application.StartupPath & "\UAB\" & updateFile) Then
                    log.Info("Precedente aggiornamento non completato")

                    Me.m_processLiveUpdate_Exited(updateFile, Nothing)
                ElseIf Not File.Exists(Application.StartupPath & "\UAB\OLD_UPDATE\" & updateFile.Substring(0, updateFile.Length - 3) & "txt") Then

                    ' Reached when the file is not in UAB and has no .txt twin in UAB\OLD_UPDATE.
                    ' The twin is the update name with its last three characters replaced by
                    ' "txt", so pkg.zip checks pkg.txt, and a name under three characters throws
                    ' and goes to the Catch.
                    log.Info("Trovato nuovo aggiornamento.")

                    If MsgBox(frm_agent_msg_Update_Available1 & frm_agent_msg_Update_Available2, _
                                        MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.MsgBoxSetForeground, _
                                        frm_Updater_title.Replace("[Belleno]", strProductName)).Equals(MsgBoxResult.Yes) Then
                        log.Info("Avvio download aggiornamento")
                        m_mnkIcon.Text = frm_Agent_msg_DownloadingText
                        ' During the download the status is off and the Disable and Close menus
                        ' are greyed. Close is re-enabled afterwards, while m_mnuDisable is left
                        ' disabled by this method.
                        SetStatus(False)
                        m_mnuDisable.Enabled = False
                        m_mnuClose.Enabled = False
                        m_processLiveUpdate = New Process
                        m_processLiveUpdate.StartInfo.FileName = Application.StartupPath & "\MnkServices.exe"
                        m_processLiveUpdate.StartInfo.Arguments = "get_update " & updateFile
                        m_processLiveUpdate.StartInfo.UseShellExecute = False
                        m_processLiveUpdate.StartInfo.CreateNoWindow = True

                        ' EnableRaisingEvents makes the Exited handler run when the helper ends,
                        ' and WaitForExit blocks this tick until then.
                        m_processLiveUpdate.EnableRaisingEvents = True
                        m_processLiveUpdate.Start()

                        m_processLiveUpdate.WaitForExit()
                        SetStatus(True)

                        m_mnuClose.Enabled = True
                        m_mnkIcon.Icon = iconDefault
                        m_mnkIcon.Text = strProductName
                    Else
                        ' Proviamo a scaricare il file in un secondo momento
                    End If
                Else
                    log.Info("Non ci sono aggiornamenti disponibili")

                End If
            Else
                log.Info("Non ci sono aggiornamenti disponibili")
            End If

        Catch ex As Exception
            log.Error("#51# Catturata eccezione: " & ex.Message & vbCrLf & _
                             "Sorgente eccezione: " & ex.StackTrace)
            'Verifichiamo dopo 10 secondi
            m_timerLiveUpdate.Interval = 10000
        Finally
            ' The Finally drops the process reference, clears m_bCheckingUpdate and starts the
            ' timer again, so the check repeats whether or not this tick failed.
            If Not (m_processLiveUpdate Is Nothing) Then m_processLiveUpdate = Nothing
            m_bCheckingUpdate = False
            m_timerLiveUpdate.Start()
        End Try

    End Sub

    ''' <summary>
    ''' Runs on helper exit, or is called directly with a String sender for a leftover download. For
    ''' a Process sender the exit code is read and the file name is taken after "get_update ", so
    ''' "get_update pkg.zip" gives pkg.zip. Code 0 shows all three messages and 3 only the last two;
    ''' either lets OK start the install, and any other code does nothing.
    ''' </summary>
    Private Sub m_processLiveUpdate_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_processLiveUpdate.Exited
        Dim ret As Integer
        Dim updateFileName As String
        Try

            log.Info("Completamento Aggiornamento")

            ' The type is compared by its full name, so only an exact Process takes this branch
            ' and anything else is cast to String.
            If sender.GetType().ToString().Equals("System.Diagnostics.Process") Then
                log.Info("Download Completato")
                Dim p As Process = CType(sender, Process)
                ret = p.ExitCode

                Const SUBSTR As String = "get_update "
                updateFileName = p.StartInfo.Arguments
                updateFileName = updateFileName.Substring(SUBSTR.Length, updateFileName.Length - SUBSTR.Length)
            Else
                ret = 0
                updateFileName = CType(sender, String)
            End If

            Application.EnableVisualStyles()
            Application.DoEvents()
            Select Case ret
                Case 0 'OK
                    If MsgBox(msg_LiveUpdate1 & vbCrLf & _
                                        msg_LiveUpdate2.Replace("[Belleno]", strProductName) & vbCrLf & _
                                        msg_LiveUpdate3.Replace("[Belleno]", strProductName), _
                                        MsgBoxStyle.Information Or MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxSetForeground, _
                                        frm_Updater_title.Replace("[Belleno]", strProductName)).Equals(MsgBoxResult.Ok) Then
                        Me.CompletamentoAggiornamento(updateFileName)
                    End If
                Case 3
                    If MsgBox(msg_LiveUpdate2.Replace("[Belleno]", strProductName) & vbCrLf & _
                                        msg_LiveUpdate3.Replace("[Belleno]", strProductName), _
                                    MsgBoxStyle.Information Or MsgBoxStyle.OkCancel Or MsgBoxStyle.MsgBoxSetForeground, _
                                    frm_Updater_title.Replace("[Belleno]", strProductName)).Equals(MsgBoxResult.Ok) Then
                        Me.CompletamentoAggiornamento(updateFileName)
                    End If
            End Select
        Catch ex As System.Exception
            log.Error("#52# Catturata eccezione: " & ex.Message & vbCrLf & _
                            "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Private Sub CompletamentoAggiornamento(ByVal fileName As String)
        Try
            Dim p As Process = New Process
            p.StartInfo.FileName = Application.StartupPath & "\MnkServices.exe"
            p.StartInfo.Arguments = "starting_update " & fileName
            p.StartInfo.UseShellExecute = False
            p.StartInfo.CreateNoWindow = True

            p.Start()

            Me.CloseMe(2)
        Catch ex As System.Exception
            log.Error("#52a# Catturata eccezione: " & ex.Message & vbCrLf & _
                                        "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only a bare file name: not empty, no invalid file-name characters, no whitespace,
    ''' not "." or "..", and unchanged by Path.GetFileName. So "pkg.zip" passes, while "a b.zip" and
    ''' "..\pkg.zip" fail.
    ''' </summary>
    Private Shared Function IsUpdateFileName(ByVal name As String) As Boolean
        If String.IsNullOrEmpty(name) Then Return False
        If name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Return False
        For Each c As Char In name
            If Char.IsWhiteSpace(c) Then Return False
        Next
        If name.Equals(".") OrElse name.Equals("..") Then Return False
        Return name.Equals(Path.GetFileName(name))
    End Function

#End Region




    ''' <summary>
    ''' Acts once per enabling: the timer turns itself off, aborts the recording, resets the icon
    ''' and shows the macro length error.
    ''' </summary>
    Private Sub timerRecAbort_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_timerRecAbort.Tick
        Try
            m_timerRecAbort.Enabled = False

            RecPlay1.AbortRec()
            m_mnkIcon.Icon = iconDefault 'goblu

            MsgBox(frm_Agent_msg_error_macro_lenght, MsgBoxStyle.Critical)
        Catch ex As System.Exception
            log.Error("#53# Catturata eccezione: " & ex.Message & vbCrLf & _
                             "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Acts once per enabling: the timer turns itself off and shows the recording warning in the
    ''' tray.
    ''' </summary>
    Private Sub timerRecWarning_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_timerRecWarning.Tick
        Try
            m_timerRecWarning.Enabled = False

            ShowTrayInfo(frm_Agent_bln_rec_warning_title, frm_Agent_bln_rec_warning_msg)
        Catch ex As System.Exception
            log.Error("#54# Catturata eccezione: " & ex.Message & vbCrLf & _
                             "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the form with code -11 when the drive root of the startup path, taken as its first
    ''' three characters, is not among the logical drives. A startup path that is not drive-rooted
    ''' never matches and closes it too.
    ''' </summary>
    Private Sub m_timerFlash_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_timerFlash.Tick
        Try
            Dim strDriveAppication As String = Application.StartupPath.Substring(0, 3) 'C:\
            Dim strDrives() As String = Environment.GetLogicalDrives
            Dim idxPos As Integer = Array.IndexOf(strDrives, strDriveAppication)
            If idxPos < 0 Then CloseMe(-11)
            strDrives = Nothing
            idxPos = Nothing

        Catch ex As IOException
            log.Error("#55# Catturata eccezione: " & ex.Message & vbCrLf & _
                    "Sorgente eccezione: " & ex.StackTrace)
        Catch ex As System.Exception
            log.Error("#56# Catturata eccezione: " & ex.Message & vbCrLf & _
                    "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds m_mnkProcesses from macros.ListaMacro, copying each macro's fields into a new
    ''' ActiveProcess and skipping entries whose application name is iexplorer in any letter case.
    ''' Kept entries are packed into a temporary array and then copied into a right-sized
    ''' m_mnkProcesses. It returns False with no macros, leaving the map unchanged, and also returns
    ''' False on error.
    ''' </summary>
    Public Function LoadMapProcess() As Boolean
        Try

            If macros.NumeroMacro > 0 Then
                Dim iKept As Integer = 0

                Dim tmpMnkProcesses(macros.NumeroMacro - 1) As ActiveProcess
                Dim tmpValueProcesses As ActiveProcess
                Dim i As Integer
                For i = 0 To macros.NumeroMacro - 1

                    If Not macros.ListaMacro(i).ApplicationName.ToLower.Equals("iexplorer") Then

                        tmpValueProcesses = New ActiveProcess
                        tmpValueProcesses.applicationName = macros.ListaMacro(i).ApplicationName
                        tmpValueProcesses.fileMD5 = macros.ListaMacro(i).MD5
                        tmpValueProcesses.fileName = macros.ListaMacro(i).FileName
                        tmpValueProcesses.fileSize = macros.ListaMacro(i).FileSize
                        ' MacroFileName is stored as a full path under m_macroPath.
                        tmpValueProcesses.MacroFileName = m_macroPath & "\" & macros.ListaMacro(i).MacroFileName
                        tmpValueProcesses.URL = macros.ListaMacro(i).URL
                        tmpValueProcesses.windowCaption = macros.ListaMacro(i).WindowCaption
                        tmpValueProcesses.windowClassName = macros.ListaMacro(i).WindowsClassName
                        tmpValueProcesses.windowXPosition = macros.ListaMacro(i).WindowXPosition
                        tmpValueProcesses.windowYPosition = macros.ListaMacro(i).WindowYPosition
                        tmpValueProcesses.windowXDim = macros.ListaMacro(i).WindowXDim
                        tmpValueProcesses.windowYDim = macros.ListaMacro(i).WindowYDim
                        tmpValueProcesses.windowStatus = macros.ListaMacro(i).WindowStatus
                        tmpValueProcesses.frameName = macros.ListaMacro(i).FrameName
                        tmpValueProcesses.frameURL = macros.ListaMacro(i).FrameUrl
                        tmpValueProcesses.macroName = macros.ListaMacro(i).MacroName
                        tmpValueProcesses.IEToolbarSize = macros.ListaMacro(i).IEToolbarSize
                        tmpValueProcesses.Note = macros.ListaMacro(i).Notes

                        tmpMnkProcesses(iKept) = tmpValueProcesses

                        iKept = iKept + 1

                        tmpValueProcesses = Nothing

                    End If

                Next

                ' ReDim to iKept - 1 gives exactly iKept slots, so 3 macros with one iexplorer
                ' give 2. With iKept = 0 the array is empty and the method still returns True.
                ReDim m_mnkProcesses(iKept - 1)
                For i = 0 To iKept - 1
                    Me.m_mnkProcesses(i) = tmpMnkProcesses(i)
                Next

                Return True
            Else
                Return False
            End If

        Catch ex As System.Exception
            log.Error("#58# Catturata Eccezione: " & ex.Message & vbCrLf & _
                            "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Marks as logged in every entry with the same application and window class as lastProcess.
    ''' IEFrame windows match by URL and others by caption. It then appends lastProcess as a new
    ''' last entry, or makes it the only entry when there is no array yet.
    ''' </summary>
    Private Function ReMapProcess(ByVal lastProcess As ActiveProcess) As Boolean
        Try

            If Not m_mnkProcesses Is Nothing Then

                For i As Integer = 0 To m_mnkProcesses.Length - 1
                    If m_mnkProcesses(i).applicationName.Equals(lastProcess.applicationName) AndAlso _
                       m_mnkProcesses(i).windowClassName.Equals(lastProcess.windowClassName) Then

                        If lastProcess.windowClassName.Equals("IEFrame") AndAlso _
                            m_mnkProcesses(i).URL.Equals(lastProcess.URL) Then

                            m_mnkProcesses(i).loginDone = True

                        ElseIf Not lastProcess.windowClassName.Equals("IEFrame") AndAlso _
                                m_mnkProcesses(i).windowCaption.Equals(lastProcess.windowCaption) Then

                            m_mnkProcesses(i).loginDone = True
                        End If
                    End If
                Next

                ' ReDim Preserve to the old Length grows the array by one, so 4 entries become 5
                ' and lastProcess lands at index 4.
                ReDim Preserve Me.m_mnkProcesses(Me.m_mnkProcesses.Length)
                Me.m_mnkProcesses(Me.m_mnkProcesses.Length - 1) = lastProcess


            Else

                ReDim Me.m_mnkProcesses(0)
                Me.m_mnkProcesses(0) = lastProcess

            End If

        Catch ex As System.Exception
            log.Error("#59# Catturata eccezione: " & ex.Message & vbCrLf & _
                              "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Reloads the map from macros and copies loginDone from the previous entry with the same
    ''' fileName. With no existing map or no macros, the map is cleared instead, and if
    ''' LoadMapProcess fails the map is left unchanged.
    ''' </summary>
    Private Function ReMapProcess() As Boolean
        Try

            If (m_mnkProcesses Is Nothing) OrElse (macros.NumeroMacro <= 0) Then
                m_mnkProcesses = Nothing
            Else
                'Flusso di elaboerazione:
                'si ricarica il map delle macro e,
                'se esiste gia si prende lo stato di loggato da quella precedente

                Dim tmpLastMnkProcess() As ActiveProcess

                ReDim tmpLastMnkProcess(m_mnkProcesses.Length - 1)
                tmpLastMnkProcess = m_mnkProcesses
                If LoadMapProcess() Then
                    Dim found As Boolean, x As Integer
                    For i As Integer = 0 To m_mnkProcesses.Length - 1
                        found = False
                        x = 0
                        ' The search stops at the first previous entry with a matching fileName.
                        ' Entries new in macros keep whatever loginDone LoadMapProcess gave them.
                        While (x < tmpLastMnkProcess.Length) AndAlso Not found 'pare ke sia meglio ;)
                            If m_mnkProcesses(i).fileName.Equals(tmpLastMnkProcess(x).fileName) Then
                                m_mnkProcesses(i).loginDone = tmpLastMnkProcess(x).loginDone
                                found = True
                            End If
                            x += 1
                        End While
                    Next

                End If
            End If

        Catch ex As System.Exception
            log.Error("#60# Catturata eccezione: " & ex.Message & vbCrLf & _
                              "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Function



End Class
