Imports Microsoft.Web.Services2.Security.X509

Namespace Security
    ''' <summary>
    ''' Il certificato dell'utente: il primo che le regole di Certificates accettano nello store
    ''' (edizione OFFICE con il token, MOBILE senza), altrimenti quello di prova che carica CTrial
    ''' (TRIAL). Se nessuno è accettato Founded è False.
    ''' </summary>
    Public Class Certificato
        Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

        Public Enum VERSIONE_BELLENO
            OFFICE
            MOBILE
            TRIAL
        End Enum

        Private m_cert As X509Certificate
        Private m_versione As VERSIONE_BELLENO

        Public Sub New()
            Try
                m_versione = VersioneDaToken()
                Dim certs As X509CertificateCollection = Certificates.GetBellenoCertificates()
                If Not certs Is Nothing AndAlso certs.Count > 0 Then
                    m_cert = certs(0)
                Else
                    Dim trial As X509Certificate = New CTrial().GetCertificate()
                    If Not trial Is Nothing AndAlso Certificates.IsCertificatoBelleno(trial) Then
                        m_cert = trial
                        m_versione = VERSIONE_BELLENO.TRIAL
                    End If
                End If
            Catch ex As Exception
                log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            End Try
            log.Info("Certificato trovato: " & Founded.ToString & " - versione: " & m_versione.ToString)
        End Sub

        ''' <summary>
        ''' Un certificato appena installato (CAttivazione), se le regole di Certificates lo accettano.
        ''' </summary>
        Public Sub New(ByVal cert As X509Certificate)
            m_versione = VersioneDaToken()
            If Not cert Is Nothing AndAlso Certificates.IsCertificatoBelleno(cert) Then m_cert = cert
        End Sub

        ''' <summary>
        ''' OFFICE quando il token è presente, MOBILE senza.
        ''' </summary>
        Private Shared Function VersioneDaToken() As VERSIONE_BELLENO
            If Not main.myToken Is Nothing AndAlso main.myToken.Init() Then Return VERSIONE_BELLENO.OFFICE
            Return VERSIONE_BELLENO.MOBILE
        End Function

        Public ReadOnly Property Founded() As Boolean
            Get
                Return Not m_cert Is Nothing
            End Get
        End Property

        ''' <summary>
        ''' Il numero di serie ordinato, con separatore tra le coppie di cifre ("" nessuno, "-");
        ''' "serial" è il numero di serie come NumeroSeriale. "" senza certificato.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal separatore As String) As String
            Get
                If m_cert Is Nothing Then Return ""
                If separatore = "serial" Then separatore = ""
                Return Certificates.SerialNumberOrdinato(m_cert.GetSerialNumberString, separatore)
            End Get
        End Property

        Public ReadOnly Property NumeroSeriale() As String
            Get
                Return Item("")
            End Get
        End Property

        ''' <summary>
        ''' Il nome della cartella delle macro dell'utente (macros\&lt;nome&gt;).
        ''' </summary>
        Public ReadOnly Property NomeLPM() As String
            Get
                Return Item("")
            End Get
        End Property

        Public ReadOnly Property Email() As String
            Get
                If m_cert Is Nothing Then Return ""
                Return m_cert.SubjectAlternativeName
            End Get
        End Property

        Public ReadOnly Property Subject() As String
            Get
                If m_cert Is Nothing Then Return ""
                Return m_cert.GetNameInfo(System.Security.Cryptography.X509Certificates.X509NameType.SimpleName, False)
            End Get
        End Property

        Public Property VersioneBelleno() As VERSIONE_BELLENO
            Get
                Return m_versione
            End Get
            Set(ByVal value As VERSIONE_BELLENO)
                m_versione = value
            End Set
        End Property

        ''' <summary>
        ''' La chiave di cifratura dei file dell'utente: l'MD5 (32 caratteri) della chiave di
        ''' Belleno, del numero di serie e del PIN.
        ''' </summary>
        Public ReadOnly Property EncryptedKey(ByVal pin As String) As String
            Get
                Return Cryptography.MD5.HashString(main.mnkCryptKey & Item("") & pin, False)
            End Get
        End Property
    End Class
End Namespace
