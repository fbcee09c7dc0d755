' Runs a background polling loop that watches a security token and drives the application's state
' from the result. About once a second, while no database view is shown and the token is not busy,
' it opens the token and checks its certificate. It can restart the token client driver and
' re-check, and it raises or clears the flags m_mnkState, m_bRightToken, m_bAnotherTokenYet,
' m_bAlreadyWrong and m_bAlreadyAbsent. Each change of m_mnkState is paired with a
' SetShowContextMenu call. A nested helper shows a custom message dialog on whatever thread runs
' its ThreadProc.
Imports System.IO
Imports Belleno.Security
Imports Belleno.Security.Feitian
Imports System.Security.Cryptography
Imports System.Threading
Imports log4net


Partial Public Class CBelleno
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Members without an explicit value count on from the previous one, so NON_ATTIVA is 1 and
    ''' ASSENTE is 2.
    ''' </summary>
    Enum STATO_WINDOWS_LOGIN As Integer
        ATTIVA = 0
        NON_ATTIVA
        ASSENTE
    End Enum
    ''' <summary>
    ''' As above, the values run 0 to 3 in declaration order.
    ''' </summary>
    Private Enum TIPO_FORZATURA As Integer
        NESSUNA = 0
        REGISTRAZIONE_INIZIO
        REGISTRAZIONE_IN_CORSO
        LOGIN
    End Enum

#Region "Variabili Private"
#Region "Variabili gestione stato token"

#End Region

#End Region


#Region "Polling Thread"
    'If token driver is running, driver can wait for a pin, when it has closed, I can
    'be sure that all accesses to token are finished and I can safely start the library
    Private Sub PollingProc()
        Try
            ' A thread's name can be set only once, so it is assigned only while still unset.
            If Thread.CurrentThread.Name Is Nothing Then
                Thread.CurrentThread.Name = "PollingToken"
            End If
            Do
                Thread.Sleep(1000)
                ' Both guards are re-read every second, so polling pauses without ending the
                ' thread.
                If m_showingDB = False And myToken.IsBusy = False Then
                    'Apre il token e verifica il certificato
                    ' Periodicamente verifica che il Token inserito sia quello corretto
                    Dim retOpen As Boolean = myToken.Open()

                    ' A failed open counts as an absent token. The menu is hidden only on the
                    ' change from active, not on every poll.
                    If Not retOpen Then
                        m_bRightToken = False
                            'Se è assente il token
                            If m_mnkState = True Then
                                m_mnkState = False
                                SetShowContextMenu(False, True)
                            End If

                    Else
                        ' If the token opens but reports a nonzero error code, this poll changes
                        ' nothing.
                        If myToken.ErrorCode = 0 Then
                            Select Case Certificates.VerificaCertificato(mnkCertificato(""))
                                Case -2
                                    'Se il driver client token non è avviato
                                    'Lo si avvia e lo si testa nuovamente
                                    Dim strFileDriver As String = TokenEPass1K.FileDriver
                                    ' When the driver file is missing, nothing is restarted and
                                    ' the next poll simply checks again.
                                    If System.IO.File.Exists(strFileDriver) Then
                                        Dim clientToken As System.Diagnostics.Process = TokenEPass1K.DriverTokenAvviato("ep1k_certd")
                                        If Not clientToken Is Nothing Then
                                            ' Any running client process is killed first, so
                                            ' AvviaDriver starts one fresh instance rather than a
                                            ' second copy.
                                            clientToken.Kill()
                                            clientToken = Nothing
                                        End If
                                        TokenEPass1K.AvviaDriver(strFileDriver)

                                        ' Gives the restarted driver five seconds before the
                                        ' certificate is checked again.
                                        Thread.Sleep(5000)

                                        Select Case Certificates.VerificaCertificato(mnkCertificato(""))
                                            Case -2 'non attende piu' il token correto: token errato
                                                ' A wrong token must be seen on two polls before the
                                                ' program closes. On the first, -2 after a restart
                                                ' sets m_bAnotherTokenYet. On the next poll that
                                                ' gives -2 again, the message is shown and
                                                ' CloseMe(-3) runs.
                                                If m_bAnotherTokenYet Then
                                                    ' Marked busy before the modal message, so the
                                                    ' IsBusy guards treat the token as in use while
                                                    ' closing proceeds.
                                                    myToken.IsBusy = True
                                                    MsgBox(frm_Agent_msg_error_Bad_user.Replace("[Belleno]", strProductName) & vbCrLf & _
                                                        msg_Belleno_Closing.Replace("[Belleno]", strProductName))
                                                    CloseMe(-3)
                                                Else
                                                    m_bRightToken = False
                                                    m_bAnotherTokenYet = True
                                                    If m_mnkState Then
                                                        m_mnkState = False
                                                        SetShowContextMenu(False, True)
                                                    End If
                                                    'Belleno resta aperto se si spera in un token corretto
                                                End If
                                            Case -1 'token segnato come bloccato anche con il client token chiuso
                                                If m_mnkState Then
                                                    m_mnkState = False
                                                    SetShowContextMenu(False, True)
                                                End If
                                            Case 0 'token corretto; mantiene il client kill aperto in attesa di un logout, e torna lo stato attivo
                                                m_bRightToken = True
                                                If m_mnkState = False Then
                                                    m_mnkState = True
                                                    SetShowContextMenu(True, True)
                                                    ' Clearing the flag here means a later wrong token
                                                    ' again gets one tolerated poll before closing.
                                                    m_bAnotherTokenYet = False
                                                    If m_bAlreadyWrong Then m_bAlreadyWrong = False
                                                    If m_bAlreadyAbsent Then m_bAlreadyAbsent = False
                                                End If
                                        End Select
                                    End If
                                Case -1
                                    ' The driver is restarted only on the change from active to
                                    ' inactive, not on every poll that reports -1.
                                    If m_mnkState = True Then
                                        m_mnkState = False
                                        SetShowContextMenu(False, True)
                                        'Chiude il driver client Eutron
                                        Dim strFileDriver As String = TokenEPass1K.FileDriver
                                        If System.IO.File.Exists(strFileDriver) Then
                                            Dim clientToken As System.Diagnostics.Process = TokenEPass1K.DriverTokenAvviato("ep1k_certd")
                                            If Not clientToken Is Nothing Then
                                                clientToken.Kill()
                                                clientToken = Nothing
                                            End If
                                            TokenEPass1K.AvviaDriver(strFileDriver)
                                            ' Only drops the local reference; the restarted driver
                                            ' keeps running.
                                            clientToken = Nothing
                                        End If
                                    End If
                                    'Avvia il client eutron se non già aperto


                                Case 0
                                    m_bRightToken = True
                                    ' IsBusy is checked again because it may have changed while
                                    ' Open and the certificate check ran. The -2 retry path above
                                    ' activates without this check.
                                    If m_mnkState = False And myToken.IsBusy = False Then
                                        ' non deve attivare token se libstring è in funzione
                                        ' (dopo log-out ho errore broker catastrofico)
                                        ' (myToken.IsBusy è false solo quando MnkData_Library è libero)
                                        m_mnkState = True
                                        SetShowContextMenu(True, True)
                                        m_bAnotherTokenYet = False
                                        If m_bAlreadyWrong Then m_bAlreadyWrong = False
                                        If m_bAlreadyAbsent Then m_bAlreadyAbsent = False
                                    End If
                            End Select
                        End If
                    End If

                End If
            Loop While True
        Catch ex As Exception
            ' The Do loop lies inside the Try, so any exception is logged and ends polling for
            ' good.
            log.Error("#90# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Signature for handlers that receive a HotKeyPressedEventArgs along with the sender.
    ''' </summary>
    Public Delegate Sub HotKeyPressedEventHandler(ByVal sender As Object, ByVal e As HotKeyPressedEventArgs)

#Region " Codice generato da Progettazione Window Form "

    ''' <summary>
    ''' Holds the message text and status until ThreadProc builds the form on its own thread.
    ''' </summary>
    Public Class ThreadCustomMessage
        Private m_description As String
        Private m_status As Boolean
        Private customMsg As Belleno.frmCustomMessage

        Public Sub New(ByVal text As String, ByVal status As Boolean)
            m_description = text
            m_status = status
        End Sub

        ''' <summary>
        ''' ShowDialog blocks the calling thread until the dialog closes, so this method returns
        ''' only afterwards.
        ''' </summary>
        Public Sub ThreadProc()
            customMsg = New frmCustomMessage(m_description, m_status)

            ' The dialog result is not used; every way of closing leads to the same cleanup.
            If customMsg.ShowDialog() = DialogResult.OK Then
            End If

            ' Disposing releases the form's window resources once the dialog has closed, and the
            ' field is cleared afterwards.
            If Not customMsg Is Nothing Then
                customMsg.Dispose()
                customMsg = Nothing
            End If
        End Sub ' ThreadProc

    End Class
#End Region


End Class
