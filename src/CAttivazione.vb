' Activates a user's service through the enroll web service and installs the returned certificate,
' either in the mobile certificate store or on a USB token. Callers set User and Password before
' Attiva, and Email before RecuperaCredenziali; these properties only read and write fields of one
' shared m_utente. Attiva chains Enroll, the certificate install, a search for the installed
' certificate in main.mnkCertificato and CompletaAttivazione with the provisioning ID that Enroll
' produced. Every outcome is reported as an integer code rather than an exception. ForzaDriver
' restarts the token driver between failed certificate searches.
Option Explicit On 

Imports log4net
Imports System.Reflection
Imports Belleno.Security.Kernel32ATR
Imports System.Threading

Public Class CAttivazione
    ''' <summary>
    ''' The logger is named after the declaring type, so every entry of this class goes under one
    ''' logger.
    ''' </summary>
    Private ReadOnly log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Used only on the token path, as the password of the certificate bytes handed to
    ''' ImportCertFromMemory.
    ''' </summary>
    Private Const PASSWORD_CERTIFICATE As String = "<certificate-password>"
    Private Const TOKEN_PIN As String = "<token-pin>"
    Private Const MAX_TENTATIVI As Integer = 3

    ''' <summary>
    ''' Passed only to Enroll in Attiva; ListaSeriali exposes whatever it holds after that call.
    ''' </summary>
    Private m_seriali() As String
    Private m_utente As New wsEnroll.Utente


    ''' <summary>
    ''' User, Password and Email read and write fields of m_utente, which Attiva and
    ''' RecuperaCredenziali send to the web services.
    ''' </summary>
    Public Property User() As String
        Get
            Return m_utente.user
        End Get
        Set(ByVal Value As String)
            m_utente.user = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return m_utente.pwd
        End Get
        Set(ByVal Value As String)
            m_utente.pwd = Value
        End Set
    End Property

    Public ReadOnly Property ListaSeriali() As String()
        Get
            Return m_seriali
        End Get
    End Property

    Public Property Email() As String
        Get
            Return m_utente.email
        End Get
        Set(ByVal Value As String)
            m_utente.email = Value
        End Set
    End Property

    ''' <summary>
    ''' Results: -15 for an empty user or password, -8 to -1 passed on from Enroll (with -7 also for
    ''' a server -1 at completion), 1 already active, 2 mobile activation done, 0 token activation
    ''' done, -9 certificate not found, -12 or -13 import failures, -14 or -16 token not ready, -17
    ''' any exception.
    ''' </summary>
    Public Function Attiva() As Integer
        Dim provisionigID As Integer
        Dim init As Boolean
        Dim attivazione As wsEnroll.VERSIONE

        Try
            ' If either field is Nothing, Equals throws, and the Catch below turns that into -17.
            If m_utente.user.Equals("") OrElse m_utente.pwd.Equals("") Then
                Attiva = -15
            Else
                'Settiamo il certificato per l'accesso in https
                System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf CPolicy20.ValidateCertificate)

                'Creazione istanza WebService Enroll
                Dim autoEnr As New ws_certEnrollNew.AutoEnroll
                ' After Enroll, crt.byteCert is read as the certificate bytes to install on either
                ' path.
                Dim crt As New ws_certEnrollNew.Certificato

                'esecuzione enroll
                Select Case autoEnr.Enroll(m_utente.user, m_utente.pwd, attivazione, crt, m_seriali, provisionigID)
                    ' Negative Enroll results from -8 to -1 are returned unchanged, each through
                    ' its own Case.
                    Case -8 ' Errore
                        Attiva = -8
                    Case -7
                        Attiva = -7
                    Case -6
                        Attiva = -6
                    Case -5
                        Attiva = -5
                    Case -4
                        Attiva = -4
                    Case -3
                        Attiva = -3
                    Case -2
                        Attiva = -2
                    Case -1
                        Attiva = -1
                    Case 1  'Il servizio è attivo
                        Attiva = 1
                    ' Enroll's 0 means activation is still needed; attivazione, filled in the same
                    ' call, picks the install path.
                    Case 0  'Il servizio è da attivare

                        ' Set only once a certificate has been stored in main.mnkCertificato, so
                        ' CompletaAttivazione never runs without one.
                        Dim oper As Boolean = False

                        Select Case attivazione
                            ' The certificate file name is the last five characters of the user
                            ' name plus .mcert, so "abcdefgh" gives "defgh.mcert". A user name
                            ' shorter than five characters makes Substring throw, and the result
                            ' is -17.
                            Case wsEnroll.VERSIONE.MOBILE, wsEnroll.VERSIONE.MOBILE_TOKEN

                                '***Installiamo il certificato su Mobile
                                If CMobile.InstallaCertificato(crt.byteCert, m_utente.user.Substring(m_utente.user.Length - 5) & ".mcert") = True Then

                                    ' Without a certificate found after the install the
                                    ' result is -9, as on the token, and nothing is completed.
                                    Dim mnkCert As Microsoft.Web.Services2.Security.X509.X509CertificateCollection = Belleno.Security.Certificates.GetBellenoCertificates
                                    If mnkCert.Count > 0 Then
                                        ' The first certificate found is kept, since
                                        ' CompletaAttivazione below reads main.mnkCertificato.
                                        main.mnkCertificato = New Security.Certificato(mnkCert(0))
                                        main.mnkCertificato.VersioneBelleno = Security.Certificato.VERSIONE_BELLENO.MOBILE
                                        oper = True
                                        ' The mobile path reports success as 2, while the token
                                        ' path reports it as 0.
                                        Attiva = 2
                                    Else
                                        Attiva = -9
                                    End If
                                Else
                                    Attiva = -9
                                End If

                            Case wsEnroll.VERSIONE.TOKEN

                                '***************iMMISSIONE TOKEN
                                init = main.myToken.Init()

                                ' Polls once per second while Init succeeds but reports code 40,
                                ' with no upper limit; this blocks the calling thread for the
                                ' whole wait.
                                Do While (init = True AndAlso main.myToken.ErrorCode = 40)
                                    'Attendo
                                    Thread.Sleep(1000)

                                    'Non devo usare DoEvents in modo indiretto, ma solo in modo diretto a livello grafico
                                    'only manage window stuff, don’t put any real work there
                                    'e anche qui, non posso usare Application.DoEvents, altrimenti si uppa il sistema

                                    init = main.myToken.Init()
                                Loop

                                Dim goOneMore As Boolean = True
                                ' While no token is found (code 30), the user is asked in a
                                ' dialog. OK waits three seconds and tries Init again; any other
                                ' answer ends the loop.
                                Do While (init = False And main.myToken.ErrorCode = 30 And goOneMore = True)
                                    'Chiedere cosa fare 
                                    'd=close -> goOneMore=false
                                    'd=ok -> goOneMore = true

                                    Dim notoken As frmNoTokenFound = New frmNoTokenFound

                                    If notoken.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                        Thread.Sleep(3000)
                                        init = main.myToken.Init()
                                        goOneMore = True
                                    Else
                                        goOneMore = False
                                    End If

                                Loop

                                'tentativo avvenuto con successo?        
                                If (init = True And main.myToken.ErrorCode = 0) Then

                                    ' Attento a non mettere mai il pin in chiaro, passare da usb windows è un grande rischio
                                    Dim err As Integer = Belleno.BellenoUtility.ImportCertificate.ImportCertFromMemory(crt.byteCert, crt.byteCert.Length, PASSWORD_CERTIFICATE, main.myCPin.PIN)

                                    Select Case err
                                        ' The installed certificate is looked for up to three
                                        ' times. Each failed lookup, including the third, calls
                                        ' ForzaDriver, which restarts the driver and waits two
                                        ' seconds.
                                        Case 0
                                            Dim trovato As Boolean = False
                                            Dim i As Integer = 0
                                            Do While (trovato = False And i < 3)
                                                Dim mnkCert As Microsoft.Web.Services2.Security.X509.X509CertificateCollection = Belleno.Security.Certificates.GetBellenoCertificates
                                                If mnkCert.Count > 0 Then
                                                    trovato = True
                                                    main.mnkCertificato = New Security.Certificato(mnkCert(0))
                                                Else
                                                    ForzaDriver()
                                                End If

                                                i += 1
                                            Loop

                                            If (trovato = False) Then
                                                Attiva = -9
                                            Else
                                                oper = True
                                                Attiva = 0
                                            End If

                                        ' Import code 130 is mapped to -12; every other non-zero
                                        ' code becomes -13 and is logged.
                                        Case 130
                                            Attiva = -12 'Invalid Certificate password
                                        Case 160
                                            Attiva = -13
                                            log.Error("Errore ImportCertFromMemory: " & err.ToString)
                                        Case Else
                                            Attiva = -13
                                            log.Error("Errore ImportCertFromMemory: " & err.ToString)
                                    End Select

                                Else

                                    ' Code 30 here means the user closed the no-token dialog,
                                    ' giving -14. Any other state, including a successful Init
                                    ' with a non-zero code, gives -16.
                                    If (main.myToken.ErrorCode = 30) Then
                                        Attiva = -14
                                    Else
                                        Attiva = -16
                                    End If

                                End If

                        End Select

                        '*********************
                        If (oper = True) Then

                            ' A server result of -1 becomes -7. A 0 or any other value leaves the
                            ' 2 or 0 already set, so the keys already installed are kept.
                            Dim int3 As Integer = autoEnr.CompletaAttivazione(provisionigID, main.mnkCertificato("-"))
                            Select Case int3
                                'Se è già attiva non ha senso cancellare le chiavi ecc...
                                Case -1
                                    Attiva = -7
                                Case 0 'Attivazione ben riuscita

                            End Select

                        End If

                End Select

                crt = Nothing

            End If

        Catch ex As Exception
            ' Message and stack trace are logged together, and every exception ends as -17.
            log.Error("#1# Catturata eccezione: " & ex.Message & ControlChars.CrLf & "Sorgente eccezione: " & ex.StackTrace)
            Attiva = -17
        End Try

    End Function

    ''' <summary>
    ''' Asks the provisioning service to send the credentials to Email. It passes the language code
    ''' of the configured language, the partner id and the product name. It returns the service's
    ''' result, or the Integer default 0 when an exception is caught and logged.
    ''' </summary>
    Public Function RecuperaCredenziali() As Integer
        Try
            'Settiamo il certificato per l'accesso in https
            System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf CPolicy20.ValidateCertificate)

            Dim nwsRichiedi As New ws_ProvisioningBelleno.Attivazione
            RecuperaCredenziali = nwsRichiedi.InviaCredenziali(m_utente.email, CLocalizzazione.RecuperaCodiceLingua(main.configMnk.CurrentLanguage), CStr(main.idPartner), main.strProductName)
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & ControlChars.CrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Restarts the token driver, so that a certificate just imported can be found on the next
    ''' lookup. If the driver file is missing, nothing happens.
    ''' </summary>
    Private Sub ForzaDriver()

        Dim drvLocation As String = Belleno.Security.Feitian.TokenEPass1K.FileDriver

        If System.IO.File.Exists(drvLocation) Then
            'Checks if the process ep1k_certd is running and two cases occur:
            'a)When it is running, it is closed.
            'b)When it is not running, a message is returned.
            Dim aprocessi() As System.Diagnostics.Process
            aprocessi = System.Diagnostics.Process.GetProcessesByName("ep1k_certd")
            Dim numeroProcessi As Integer = aprocessi.Length
            ' Select stops at the first matching Case, so Case Is > 0 is reached only for two or
            ' more processes, and then only the first one is killed.
            Select Case numeroProcessi
                Case 0
                    log.Debug("Il processo ep1k_certd non era avviato")
                Case 1
                    log.Debug("Il processo ep1k_certd è avviato")
                    aprocessi(0).Kill()
                Case Is > 0
                    log.Debug("I processi che identificano ep1k_certd sono più di uno")
                    aprocessi(0).Kill()
            End Select
            aprocessi = Nothing


            'The next passage imposes the new version of the driver ep1k_certd.exe.
            Dim myProcess As New System.Diagnostics.ProcessStartInfo
            With myProcess
                .FileName = drvLocation
                .CreateNoWindow = True
                ' The driver is started hidden with the arguments "-r -s".
                .Arguments = _
                 "-r -s"
            End With
            Dim myProcessRunning As System.Diagnostics.Process
            myProcessRunning = System.Diagnostics.Process.Start(myProcess)

            ' Process.Start returns Nothing when no new process was started, and only that case is
            ' logged.
            If Not myProcessRunning Is Nothing Then
            Else
                log.Debug("Non sono riuscito ad avviare il processo")
            End If

            ' Waits two seconds, so the driver is up before the caller searches for certificates
            ' again.
            System.Threading.Thread.Sleep(2000)
        End If
    End Sub

End Class
