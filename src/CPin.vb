Option Explicit On
Option Strict On

Imports Belleno.Security
Imports log4net

Public Class CPin

#Region "Dichiarazioni private"
    Private ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private Const DEFAULT_PIN_SESSION As Integer = 3
    Private Const DEFAULT_PIN As String = "12345678"

    ' Esiti di CheckPin: 0 verificato, -1 errore, -2 annullato, -100 tentativi esauriti
    Public Const PIN_OK As Integer = 0
    Public Const PIN_NOTDEF As Integer = -1
    Public Const PIN_ESCAPE As Integer = -2
    Public Const PIN_WRONG As Integer = -100

    Private m_actualPin As String = ""
    Private m_pinRetryLeft As Integer = DEFAULT_PIN_SESSION
    Private m_actualPinLeft As Integer = DEFAULT_PIN_SESSION
    Private m_reset As Boolean = True
    Private m_busy As Boolean = False
#End Region

#Region "Proprietà"
    Public ReadOnly Property PIN() As String
        Get
            Return m_actualPin
        End Get
    End Property

    Public Property Reset() As Boolean
        Get
            Return m_reset
        End Get
        Set(ByVal Value As Boolean)
            m_reset = Value
        End Set
    End Property

    Public ReadOnly Property Busy() As Boolean
        Get
            Return m_busy
        End Get
    End Property

#End Region

#Region "Function pubbliche"
    Public Function CheckInitPin(ByRef tokenIsPresent As Boolean) As Integer
        Try
            'funzione completamente diversa dalle altre.
            'è solo in avvio del sistema
            If (Not (main.myToken Is Nothing)) Then
                tokenIsPresent = main.myToken.Init
            Else
                tokenIsPresent = False
            End If

            If ((tokenIsPresent AndAlso Not main.myToken.Login(DEFAULT_PIN)) OrElse Not configMnk.HashedPin.Equals(Cryptography.MD5.HashString(DEFAULT_PIN, False))) Then
                'significa che il pin di default non c'è più (a causa di precedente caricamento pin
                'ad un valore personalizzato, anche x il token), quindi lo lascio com'è senza chiederne
                'il cambio e lo richiedo...

                If tokenIsPresent Then
                    configMnk.IsPinDefault = False
                    configMnk.SaveCryptoXML()
                End If

                Return CheckPinWithoutThread()
            Else
                Dim ris As Integer = ChangePin(DEFAULT_PIN, True)

                If ris = 0 Then
                    Return PIN_OK
                ElseIf ris = -1 OrElse ris = -2 OrElse ris = -3 OrElse ris = -100 Then
                    Return PIN_WRONG
                End If

            End If

        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return PIN_NOTDEF

        End Try
    End Function

    'Carico semplicemente il Pin da un form normale (senza thread) modale, quindi aspetterò che l'utente inserisca il pin per 
    'continuare l'esecuzione, non posso continuare a fare nulla nell'applicazione mentre Outlook aspetta il pin!
    Public Function CheckPinWithoutThread(Optional ByVal title As String = "") As Integer
        If (Not (Reset) AndAlso Not (m_actualPin.Equals(""))) Then
            Return PIN_OK
        End If

        Dim res As DialogResult
        Dim isValid As Boolean

        Try
            'ripeto l'input del PIN fin quando lo inserisce bene o esce dall'applicazione
            Do
                Dim frm_Pin As New frmPin(title)
                res = frm_Pin.ShowDialog()
                Dim strtempPin As String = frm_Pin.PIN
                frm_Pin.Close()
                frm_Pin = Nothing
                If res.Equals(DialogResult.OK) Then
                    'verifica correttezza PIN
                    isValid = VerificaPin(strtempPin)
                    If isValid Then
                        ' Il PIN è stato verificato e associato correttamente
                        m_actualPin = strtempPin
                        m_reset = False
                        SetRetryLeft()
                        CheckPinWithoutThread = PIN_OK
                    Else
                        ' Il PIN è errato
                        m_reset = True
                        If (m_pinRetryLeft > 0) Then
                            m_pinRetryLeft = m_pinRetryLeft - 1
                            m_actualPinLeft = GetTotalRetryLeft(m_actualPinLeft)

                            'devo rifare l'inserimento di almeno un'altra volta (per ora max 3)

                            If (m_pinRetryLeft > 0) Then
                                Dim frm As New frmPINErrato
                                frm.Tentativi_Parziali = m_pinRetryLeft
                                frm.Tentativi_Totali = m_actualPinLeft
                                frm.Request = frm_Pin_Errato_Request
                                frm.ShowDialog()
                                frm = Nothing

                                ' Ultima richiesta

                                If (m_actualPinLeft > 3) Then
                                    VisualizzazioneMessaggi.ShowTrayInfo(bln_Trials_Left_Title, bln_Trials_Left_Text1 & m_actualPinLeft & bln_Trials_Left_Text2)
                                ElseIf ((mnkCertificato Is Nothing AndAlso Not (main.myToken Is Nothing) AndAlso main.myToken.Init) OrElse (Not (mnkCertificato Is Nothing) AndAlso mnkCertificato.VersioneBelleno.Equals(Belleno.Security.Certificato.VERSIONE_BELLENO.OFFICE))) Then
                                    MsgBox(main.frm_PIN_msg & m_actualPinLeft & main.frm_PIN_msg1, MsgBoxStyle.Information, main.frm_PIN_msg_Warning_Title)
                                End If
                            End If
                        End If
                        CheckPinWithoutThread = PIN_ESCAPE
                    End If
                Else
                    CheckPinWithoutThread = PIN_ESCAPE
                End If
            Loop While (m_reset AndAlso Not m_pinRetryLeft.Equals(0) AndAlso Not res.Equals(DialogResult.Cancel))

            If m_pinRetryLeft.Equals(0) Then
                'Visualizzo la MsgBox prima della formattazione, altrimenti se viene
                'automaticamente focalizzata l'app (Outlook) la MsgBox non appare piu'
                'e ci si ritrova bloccati.
                MsgBox(frm_PIN_msg_Close_App.Replace("[Belleno]", strProductName))
                If (m_actualPinLeft.Equals(0) AndAlso ((mnkCertificato Is Nothing AndAlso Not (main.myToken Is Nothing) AndAlso main.myToken.Init) OrElse (Not (mnkCertificato Is Nothing) AndAlso mnkCertificato.VersioneBelleno.Equals(Belleno.Security.Certificato.VERSIONE_BELLENO.OFFICE)))) Then
                    Security.Feitian.TokenEPass1K.Formatta()
                End If
                CheckPinWithoutThread = PIN_WRONG
            End If
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            CheckPinWithoutThread = PIN_NOTDEF
        End Try
    End Function

    Public Function CheckPin(Optional ByVal title As String = "") As Integer
        If (Not (m_busy)) Then
            'Imposto la variabile per verificare che non vengano eseguiti
            'più controlli PIN contemporaneamente:
            m_busy = True

            If (Reset OrElse m_actualPin.Equals("")) Then
                Dim res As DialogResult
                Dim isValid As Boolean

                Try

                    'ripeto l'input del PIN fin quando lo inserisce bene o esce dall'applicazione
                    Do


                        Dim nOutlookHwnd As Integer = Win32.WindowsManagement.GetForegroundWindow()
                        Dim myThread As ThreadCheckPin = New ThreadCheckPin()
                        myThread.title = title
                        'nuovo VB2005: delegato è incorporato in un oggetto ThreadStart
                        Dim newThreadCheckPin As System.Threading.Thread = New System.Threading.Thread(AddressOf myThread.ShowForm)
                        newThreadCheckPin.Name = "thCheckPin"
                        newThreadCheckPin.Start()
                        ' Start method of Thread is non-blocking, so caller returns here
                        'Prego per attendere la terminazione
                        Do
                            Application.EnableVisualStyles()
                            Application.DoEvents()
                            System.Threading.Thread.Sleep(50)
                        Loop While newThreadCheckPin.IsAlive

                        res = myThread.res
                        If (res.Equals(DialogResult.OK)) Then
                            'verifica correttezza PIN

                            Dim pin_inserito As String = myThread.PIN
                            isValid = VerificaPin(pin_inserito)

                            If (isValid) Then
                                ' Il PIN è stato verificato e associato correttamente
                                m_actualPin = pin_inserito
                                m_reset = False
                                SetRetryLeft()
                                CheckPin = PIN_OK
                            Else
                                ' Il PIN è errato
                                m_reset = True
                                If (m_pinRetryLeft > 0) Then
                                    m_pinRetryLeft = m_pinRetryLeft - 1
                                    m_actualPinLeft = GetTotalRetryLeft(m_actualPinLeft)

                                    'devo rifare l'inserimento di almeno un'altra volta (per ora max 3)

                                    If (m_pinRetryLeft > 0) Then
                                        Dim frm As New frmPINErrato
                                        frm.Tentativi_Parziali = m_pinRetryLeft
                                        frm.Tentativi_Totali = m_actualPinLeft
                                        frm.Request = frm_Pin_Errato_Request
                                        frm.ShowDialog()
                                        frm = Nothing

                                        ' Ultima richiesta

                                        If (m_actualPinLeft > 3) Then
                                            VisualizzazioneMessaggi.ShowTrayInfo(bln_Trials_Left_Title, bln_Trials_Left_Text1 & m_actualPinLeft & bln_Trials_Left_Text2)
                                        ElseIf ((mnkCertificato Is Nothing AndAlso Not (main.myToken Is Nothing) AndAlso main.myToken.Init) OrElse (Not (mnkCertificato Is Nothing) AndAlso mnkCertificato.VersioneBelleno.Equals(Belleno.Security.Certificato.VERSIONE_BELLENO.OFFICE))) Then
                                            MsgBox(frm_PIN_msg & m_actualPinLeft & frm_PIN_msg1, MsgBoxStyle.Information, frm_PIN_msg_Warning_Title)
                                        End If
                                    End If
                                End If
                                CheckPin = PIN_ESCAPE
                            End If
                        Else
                            CheckPin = PIN_ESCAPE
                        End If
                        myThread = Nothing
                        newThreadCheckPin = Nothing

                        'ATTENZIONE CON Outlook2007 c'è un problema che non riesce più ad andare nella finestra di 
                        'appartenenza (Outlook per l'appunto)
                        Dim outlookHwnd As IntPtr = CType(nOutlookHwnd, IntPtr)

                        Utility.ForceForegroundWindow(outlookHwnd)


                    Loop While (m_reset AndAlso Not m_pinRetryLeft.Equals(0) AndAlso Not res.Equals(DialogResult.Cancel))

                    If m_pinRetryLeft.Equals(0) Then
                        'Visualizzo la MsgBox prima della formattazione, altrimenti se viene
                        'automaticamente focalizzata l'app (Outlook) la MsgBox non appare piu'
                        'e ci si ritrova bloccati.
                        MsgBox(frm_PIN_msg_Close_App.Replace("[Belleno]", strProductName))
                        If (m_actualPinLeft.Equals(0) AndAlso ((mnkCertificato Is Nothing AndAlso Not (main.myToken Is Nothing) AndAlso main.myToken.Init) OrElse (Not (mnkCertificato Is Nothing) AndAlso mnkCertificato.VersioneBelleno.Equals(Belleno.Security.Certificato.VERSIONE_BELLENO.OFFICE)))) Then
                            Security.Feitian.TokenEPass1K.Formatta()
                        End If
                        CheckPin = PIN_WRONG
                    End If
                Catch ex As Exception
                    log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
                    CheckPin = PIN_NOTDEF
                End Try
            Else
                CheckPin = PIN_OK
            End If
            'Reimposto la variabile per indicare che adesso posso fare il prossimo
            'controllo PIN:
            m_busy = False
        Else
            'Se onViusalAlert = False sono diventato inattivo mentre il form PIN è aperto
            'e nel frattempo era già stato riaperto un secondo form PIN, mentre il primo era
            'ancora in esecuzione.
            CheckPin = PIN_ESCAPE
        End If
    End Function

    Public Function CheckVerifyPin(ByVal pin As String, ByRef failed As Boolean) As Boolean
        Try
            Dim isValid As Boolean = VerificaPin(pin)

            If isValid Then
                SetRetryLeft()
                Return True
            Else
                If (m_pinRetryLeft > 0) Then
                    m_pinRetryLeft = m_pinRetryLeft - 1
                    m_actualPinLeft = GetTotalRetryLeft(m_actualPinLeft)

                    'devo rifare l'inserimento di almeno un'altra volta (per ora max 3)

                    If (m_pinRetryLeft > 0) Then
                        Dim frm As New frmPINErrato
                        frm.Tentativi_Parziali = m_pinRetryLeft
                        frm.Tentativi_Totali = m_actualPinLeft
                        frm.Request = frm_Pin_Errato_Request
                        frm.ShowDialog()
                        frm = Nothing

                        ' Ultima richiesta

                        If (m_actualPinLeft > 3) Then
                            VisualizzazioneMessaggi.ShowTrayInfo(bln_Trials_Left_Title, bln_Trials_Left_Text1 & m_actualPinLeft & bln_Trials_Left_Text2)
                        ElseIf ((mnkCertificato Is Nothing AndAlso Not (main.myToken Is Nothing) AndAlso main.myToken.Init) OrElse (Not (mnkCertificato Is Nothing) AndAlso mnkCertificato.VersioneBelleno.Equals(Belleno.Security.Certificato.VERSIONE_BELLENO.OFFICE))) Then
                            MsgBox(frm_PIN_msg & m_actualPinLeft & frm_PIN_msg1, MsgBoxStyle.Information, frm_PIN_msg_Warning_Title)
                        End If

                    Else
                        If (m_pinRetryLeft = 0) Then
                            failed = True
                        End If
                    End If
                End If

                Return False
            End If
        Catch ex As Exception
            log.Error("#3# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try

    End Function

    Public Function ChangePin(ByRef oldPin As String, Optional ByVal pinDefault As Boolean = False) As Integer
        Try
            Dim frm As frmChangePin

            If pinDefault Then
                frm = New frmChangePin(DEFAULT_PIN)
            Else
                frm = New frmChangePin()
            End If

            Dim res As DialogResult = frm.ShowDialog

            If (res.Equals(DialogResult.OK)) Then
                oldPin = frm.OldPin
                Dim newPin As String = frm.NewPin

                Dim myfrm As frmWaiting = New frmWaiting(main.frm_Agent_mnu_Pin_Change, -1)
                myfrm.Show()

                VisualizzazioneMessaggi.ShowTrayInfo(frm_change_PIN_title, frm_change_PIN_msg_change_in_progress)

                Dim blnPinChanged As Boolean = False

                'devo salvare sia nel token che nel config!!!

                If Not (main.myToken Is Nothing OrElse Not main.myToken.Init) Then
                    If main.myToken.Login(oldPin) Then
                        blnPinChanged = ChangeHardwarePin(oldPin, newPin)
                    Else
                        blnPinChanged = False
                    End If
                Else
                    'se il certificato è Digital locale il ChangePassword clona il certificato col nuovo pin e lo
                    'mette in scadenza il cartificato col vecchio pin
                    If (Cryptography.MD5.HashString(oldPin, False).Equals(configMnk.HashedPin)) Then
                        blnPinChanged = ChangeSoftwarePin(newPin)
                    Else
                        blnPinChanged = False
                    End If

                End If

                If (blnPinChanged) Then
                    configMnk.IsPinDefault = False
                    configMnk.SaveCryptoXML()
                    log.Debug("Cambio Pin effettutato")
                    ChangePin = 0
                Else
                    ChangePin = -2
                End If

                myfrm.Close()
                myfrm.Dispose()
                myfrm = Nothing

            ElseIf (res.Equals(DialogResult.Cancel)) Then
                ChangePin = -3
            Else
                ChangePin = -100
            End If

            frm.Dispose()
            frm = Nothing

        Catch ex As Exception
            log.Error("#4# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            ChangePin = -1
        End Try
    End Function

#End Region

#Region "Function private"
    Private Function ChangeHardwarePin(ByVal oldPin As String, ByVal newPin As String) As Boolean
        Try
            If (main.myToken.ChangePIN(oldPin, newPin)) Then
                m_actualPin = newPin
                m_reset = False
                configMnk.HashedPin = Cryptography.MD5.HashString(m_actualPin, False)
                log.Debug("Cambio Pin Hardware effettutato")
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            log.Error("#5# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function
    Private Function ChangeSoftwarePin(ByVal newPin As String) As Boolean
        Try
            m_actualPin = newPin
            m_reset = False
            configMnk.HashedPin = Cryptography.MD5.HashString(m_actualPin, False)
            log.Debug("Cambio Pin Software effettutato")
            Return True
        Catch ex As Exception
            log.Error("#6# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function
    Private Function VerificaPin(ByVal pin As String) As Boolean
        Try
            If (mnkCertificato Is Nothing AndAlso Not (main.myToken Is Nothing) AndAlso main.myToken.Init) OrElse (Not (mnkCertificato Is Nothing) AndAlso mnkCertificato.VersioneBelleno.Equals(Belleno.Security.Certificato.VERSIONE_BELLENO.OFFICE)) Then
                'versione con token: verifico il pin nel token (che mi permette
                'di accedere anche alla chiave privata, l'Hash nel configMnk mi dice
                'se devo fare la login o meno, ma non verifica il pin specifico)
                If main.myToken.Login(pin) Then
                    Return True
                Else
                    Return False
                End If
            Else
                If (Cryptography.MD5.HashString(pin, False).Equals(configMnk.HashedPin)) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            log.Error("#7# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function
    Private Function GetTotalRetryLeft(ByVal actualretryleft As Integer) As Integer
        Try
            If (mnkCertificato Is Nothing AndAlso Not (main.myToken Is Nothing) AndAlso main.myToken.Init) OrElse (Not (mnkCertificato Is Nothing) AndAlso mnkCertificato.VersioneBelleno.Equals(Belleno.Security.Certificato.VERSIONE_BELLENO.OFFICE)) Then
                Return main.myToken.RetryLeft
            Else
                Return DEFAULT_PIN_SESSION
            End If
        Catch ex As Exception
            log.Error("#8# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return 0
        End Try
    End Function
    Private Sub SetRetryLeft()
        Try
            If (mnkCertificato Is Nothing AndAlso Not (main.myToken Is Nothing) AndAlso main.myToken.Init) OrElse (Not (mnkCertificato Is Nothing) AndAlso mnkCertificato.VersioneBelleno.Equals(Belleno.Security.Certificato.VERSIONE_BELLENO.OFFICE)) Then
                m_actualPinLeft = main.myToken.RetryLeft

                If (m_actualPinLeft < DEFAULT_PIN_SESSION) Then
                    m_pinRetryLeft = m_actualPinLeft
                Else
                    m_pinRetryLeft = DEFAULT_PIN_SESSION
                End If
            Else
                m_actualPinLeft = DEFAULT_PIN_SESSION
                m_pinRetryLeft = DEFAULT_PIN_SESSION
            End If
        Catch ex As Exception
            log.Error("#9# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub
#End Region

End Class
