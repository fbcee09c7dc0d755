Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports Belleno.Security
Imports Belleno.Security.Feitian

Partial Public Class CBelleno
    Inherits System.Windows.Forms.Form

    ' Il thread che controlla periodicamente il token (PollingProc), nell'edizione con token.
    Private m_thPolling As Thread

#Region "Avvio e chiusura dell'agente"

    ''' <summary>
    ''' La seconda metà dell'avvio. Senza certificato si passa all'attivazione; nell'edizione di
    ''' prova si controlla prima la scadenza. Poi il PIN, la cartella e la lista delle macro, le
    ''' liste degli URL, il registro, i tasti di scelta rapida, i timer, il controllo del token e
    ''' dell'accesso a Windows, la barra di Internet Explorer. False quando l'avvio non può
    ''' proseguire.
    ''' </summary>
    Private Function CompletamentoConfigurazione() As Boolean
        Try
            If main.myCPin Is Nothing Then main.myCPin = New CPin
            If main.mnkCertificato Is Nothing Then
                main.mnkCertificato = New Certificato()
                If Not main.mnkCertificato.Founded Then
                    log.Info("Nessun certificato: attivazione")
                    Attivazione()
                    Return False
                End If
            End If

            If main.mnkCertificato.VersioneBelleno = Certificato.VERSIONE_BELLENO.TRIAL Then
                Dim giorni As Long = New CTrial().CheckScadenza()
                Dim frm As New frmTrial
                frm.DayLeft = CInt(giorni)
                frm.ShowDialog()
                frm.Dispose()
                If giorni < 0 Then
                    log.Info(trial_Expired)
                    Return False
                End If
            End If

            If main.myCPin.CheckInitPin(m_tokenIsPresent) <> 0 Then
                log.Info("PIN non verificato all'avvio")
                Return False
            End If

            m_macroPath = main.macroFilePath & main.mnkCertificato("")
            If Not Directory.Exists(m_macroPath) Then Directory.CreateDirectory(m_macroPath)
            main.macros = New CMacroCollection(m_macroPath & "\" & FILE_XML_MACRO, main.myCPin.PIN)
            main.urlHideList = New CUrlHideList(m_macroPath & "\Hidelist.dat")
            main.urlForceList = New CUrlForceList(m_macroPath & "\Forcelist.dat")

            SetRegistry()
            LoadMapProcess()

            m_timerActiveMonitor.Interval = configMnk.ActiveMonitorTimeOut
            m_timerCheckProc.Interval = configMnk.ProcessTimeOut
            RecPlay1.SloMoFactor = configMnk.SpeedFactor

            If configMnk.WantTB Then main.ShellWindowsHandler = New ShellWindowsListener()

            m_statoWindowsLogin = LeggiStatoWindowsLogin()

            ' Il menu si riattiva, i tasti si registrano e i timer partono.
            SetStatus(True)
            m_timerLiveUpdate.Start()

            ' L'edizione Mobile gira da una chiavetta: se l'unità sparisce l'agente si chiude.
            If main.mnkCertificato.VersioneBelleno = Certificato.VERSIONE_BELLENO.MOBILE AndAlso _
               New DriveInfo(Application.StartupPath).DriveType = DriveType.Removable Then
                m_timerFlash.Start()
            End If

            If m_tokenIsPresent Then
                If VerificaRequisiti() = -2 Then ShowTrayError(strProductName, frm_Agent_DriverProblem)
                If Not CheckServizioSmartcard() Then ShowTrayError(strProductName, frm_Agent_SmartcardProblem)
                m_thPolling = New Thread(AddressOf PollingProc)
                m_thPolling.IsBackground = True
                m_thPolling.Start()
            End If

            StartUp.CompleteUpdate()
            log.Info("Avvio completato - versione: " & main.mnkCertificato.VersioneBelleno.ToString)
            If Not main.frmSplash Is Nothing Then main.frmSplash.Hide()
            Return True
        Catch ex As Exception
            log.Error("#91# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lo stato dell'accesso a Windows con il token: ATTIVA quando Winlogon ha il modulo del token
    ''' (GinaDLL), NON_ATTIVA quando non lo ha, ASSENTE senza Winlogon.
    ''' </summary>
    Private Function LeggiStatoWindowsLogin() As STATO_WINDOWS_LOGIN
        Try
            Dim winlogon As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", False)
            If winlogon Is Nothing Then Return STATO_WINDOWS_LOGIN.ASSENTE
            Dim gina As Object = winlogon.GetValue("GinaDLL")
            winlogon.Close()
            If gina Is Nothing Then Return STATO_WINDOWS_LOGIN.NON_ATTIVA
            Return STATO_WINDOWS_LOGIN.ATTIVA
        Catch ex As Exception
            log.Error("#92# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return STATO_WINDOWS_LOGIN.ASSENTE
        End Try
    End Function

    ''' <summary>
    ''' Rilegge lo stato dell'accesso a Windows dopo un'attivazione o disattivazione e ne aggiorna
    ''' il menu.
    ''' </summary>
    Private Sub RefreshWinLogonMenu()
        m_statoWindowsLogin = LeggiStatoWindowsLogin()
        SetStatoMenuWindowsLogin()
    End Sub

    ''' <summary>
    ''' Attiva o disattiva l'agente: icona, voci del menu (Disattiva/Attiva resta disponibile),
    ''' tasti di scelta rapida e timer.
    ''' </summary>
    Private Sub SetStatus(ByVal attivo As Boolean)
        Try
            m_mnkState = attivo
            If attivo Then
                SetShowContextMenu(True, False)
                RegisterHotKey(True)
                StartTimers()
                m_mnuDisable.Text = frm_Agent_mnu_Disable
                m_mnkIcon.Icon = iconDefault
            Else
                StopTimers()
                RegisterHotKey(False)
                SetShowContextMenu(False, False)
                m_mnuDisable.Enabled = True
                m_mnuDisable.Text = frm_Agent_mnu_Enable
                m_mnkIcon.Icon = iconOff
            End If
            log.Info("Stato dell'agente: " & attivo.ToString)
        Catch ex As Exception
            log.Error("#93# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Chiude l'agente: ferma timer e controllo del token, libera i tasti di scelta rapida,
    ''' nasconde la barra di Internet Explorer e termina il processo con il codice dato.
    ''' </summary>
    Public Sub CloseMe(ByVal code As Integer)
        Try
            log.Info("Chiusura dell'agente - codice: " & code.ToString)
            StopTimers()
            If Not m_timerLiveUpdate Is Nothing Then m_timerLiveUpdate.Stop()
            If Not m_timerFlash Is Nothing Then m_timerFlash.Stop()
            If Not m_thPolling Is Nothing AndAlso Not m_thPolling Is Thread.CurrentThread Then m_thPolling.Abort()
            If Not m_hotKeys Is Nothing Then m_hotKeys.Clear()
            If Not main.ShellWindowsHandler Is Nothing Then main.ShellWindowsHandler.HideToolbar()
        Catch ex As Exception
            log.Error("#94# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        main.CloseMnk(code)
    End Sub

#End Region

End Class
