' Stand-in for Microsoft WSE 2.0 (Microsoft.Web.Services2.dll), namespace
' Microsoft.Web.Services2.Security.X509: only the types and members the program calls,
' doing real work over the .NET Framework's X509Store and X509Certificate2.
Option Strict On
Option Explicit On

Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports Fx = System.Security.Cryptography.X509Certificates

Namespace Microsoft.Web.Services2.Security.X509

    ''' <summary>
    ''' A system certificate store, read into memory by OpenRead. The framework store is closed
    ''' again before OpenRead returns, so a caller that never calls Close leaks nothing.
    ''' </summary>
    Public Class X509CertificateStore

        Public Enum StoreProvider
            ''' <summary>A system store named by the caller (CryptoAPI CERT_STORE_PROV_SYSTEM).</summary>
            System = 10
        End Enum

        ' CryptoAPI system store locations (CERT_SYSTEM_STORE_*), as the caller passes them.
        Private Const CERT_SYSTEM_STORE_CURRENT_USER As Integer = &H10000
        Private Const CERT_SYSTEM_STORE_LOCAL_MACHINE As Integer = &H20000

        ' Windows store names are case-insensitive, Mono's (folders) are not: known names are
        ' given their framework spelling, so "MY" opens the same store as StoreName.My.
        Private Shared ReadOnly s_knownStoreNames As String() = {
            "My", "Root", "CA", "Trust", "Disallowed", "AddressBook", "AuthRoot",
            "TrustedPeople", "TrustedPublisher"}

        Private ReadOnly m_location As Fx.StoreLocation
        Private ReadOnly m_storeName As String
        Private m_certificates As X509CertificateCollection

        ''' <param name="provider">Only StoreProvider.System.</param>
        ''' <param name="location">&amp;H10000 (current user) or &amp;H20000 (local machine).</param>
        ''' <param name="storeName">System store name, e.g. "MY".</param>
        Public Sub New(ByVal provider As StoreProvider, ByVal location As Integer, ByVal storeName As String)
            If provider <> StoreProvider.System Then
                Throw New ArgumentOutOfRangeException("provider")
            End If
            Select Case location
                Case CERT_SYSTEM_STORE_CURRENT_USER
                    m_location = Fx.StoreLocation.CurrentUser
                Case CERT_SYSTEM_STORE_LOCAL_MACHINE
                    m_location = Fx.StoreLocation.LocalMachine
                Case Else
                    Throw New ArgumentOutOfRangeException("location")
            End Select
            If String.IsNullOrEmpty(storeName) Then
                Throw New ArgumentNullException("storeName")
            End If
            m_storeName = storeName
            For Each known As String In s_knownStoreNames
                If String.Equals(known, storeName, StringComparison.OrdinalIgnoreCase) Then
                    m_storeName = known
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads the store's certificates. Throws (CryptographicException and the like) when the
        ''' store cannot be opened.
        ''' </summary>
        Public Function OpenRead() As Boolean
            Dim store As New Fx.X509Store(m_storeName, m_location)
            Try
                store.Open(Fx.OpenFlags.ReadOnly)
                Dim col As New X509CertificateCollection()
                For Each c As Fx.X509Certificate2 In store.Certificates
                    col.Add(New X509Certificate(c))
                    c.Reset()
                Next
                m_certificates = col
            Finally
                store.Close()
            End Try
            Return True
        End Function

        Public Sub Close()
            m_certificates = Nothing
        End Sub

        ''' <summary>The certificates read by OpenRead.</summary>
        Public ReadOnly Property Certificates() As X509CertificateCollection
            Get
                If m_certificates Is Nothing Then
                    Throw New InvalidOperationException("The certificate store is not open.")
                End If
                Return m_certificates
            End Get
        End Property

    End Class


    Public Class X509CertificateCollection
        Implements IEnumerable(Of X509Certificate)

        Private ReadOnly m_items As New List(Of X509Certificate)()

        Public Sub New()
        End Sub

        ''' <returns>The index of the added certificate.</returns>
        Public Function Add(ByVal certificate As X509Certificate) As Integer
            If certificate Is Nothing Then Throw New ArgumentNullException("certificate")
            m_items.Add(certificate)
            Return m_items.Count - 1
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As X509Certificate
            Get
                Return m_items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of X509Certificate) Implements IEnumerable(Of X509Certificate).GetEnumerator
            Return m_items.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function

    End Class


    ''' <summary>
    ''' A certificate; being an X509Certificate2 it can be passed wherever the framework expects
    ''' one. GetSerialNumberString is the framework's (big-endian hex, upper case).
    ''' </summary>
    Public Class X509Certificate
        Inherits Fx.X509Certificate2

        Private Const OID_SUBJECT_ALT_NAME As String = "2.5.29.17"
        Private Const TAG_SEQUENCE As Integer = &H30
        Private Const TAG_RFC822_NAME As Integer = &H81 ' GeneralName [1] IMPLICIT IA5String

        Friend Sub New(ByVal rawData As Byte())
            MyBase.New(rawData)
        End Sub

        Friend Sub New(ByVal certificate As Fx.X509Certificate)
            MyBase.New(certificate)
        End Sub

        ''' <summary>A certificate from the base64 text of its encoded form (DER, or anything X509Certificate2 reads).</summary>
        Public Shared Function FromBase64String(ByVal rawString As String) As X509Certificate
            Return New X509Certificate(Convert.FromBase64String(rawString))
        End Function

        ''' <summary>
        ''' The issuer's distinguished name in the legacy (.NET 1.x) form: components in encoded
        ''' order, ", " between them, e.g. "C=IT, O=Org, CN=Name" (the Issuer property has them
        ''' reversed). Same text as the framework's obsolete GetIssuerName, without its warning.
        ''' </summary>
        Public Shadows Function GetIssuerName() As String
            Return IssuerName.Decode(Fx.X500DistinguishedNameFlags.None)
        End Function

        ''' <summary>
        ''' The first rfc822Name (e-mail address) in the Subject Alternative Name extension
        ''' (2.5.29.17); "" when there is no such extension or it holds no e-mail address.
        ''' Never Nothing.
        ''' </summary>
        Public ReadOnly Property SubjectAlternativeName() As String
            Get
                For Each ext As Fx.X509Extension In Extensions
                    If ext.Oid IsNot Nothing AndAlso ext.Oid.Value = OID_SUBJECT_ALT_NAME Then
                        Dim email As String = FirstRfc822Name(ext.RawData)
                        If email IsNot Nothing Then Return email
                    End If
                Next
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The certificate's friendly name if it has one, otherwise its simple display name (the
        ''' subject CN, or what stands in for it); "" if neither. Never Nothing.
        ''' </summary>
        Public ReadOnly Property FriendlyDisplayName() As String
            Get
                Dim name As String = Nothing
                Try
                    name = FriendlyName
                Catch ex As Exception
                    name = Nothing
                End Try
                If String.IsNullOrEmpty(name) Then name = GetNameInfo(Fx.X509NameType.SimpleName, False)
                If name Is Nothing Then Return ""
                Return name
            End Get
        End Property

        ' SubjectAltName ::= SEQUENCE OF GeneralName; returns the first non-empty rfc822Name, or
        ' Nothing (also for malformed DER).
        Private Shared Function FirstRfc822Name(ByVal der As Byte()) As String
            If der Is Nothing Then Return Nothing
            Dim pos As Integer = 0
            Dim tag As Integer
            Dim len As Integer
            If Not ReadHeader(der, pos, der.Length, tag, len) OrElse tag <> TAG_SEQUENCE Then Return Nothing
            Dim seqEnd As Integer = pos + len
            While pos < seqEnd
                If Not ReadHeader(der, pos, seqEnd, tag, len) Then Return Nothing
                If tag = TAG_RFC822_NAME AndAlso len > 0 Then
                    Return Global.System.Text.Encoding.ASCII.GetString(der, pos, len)
                End If
                pos += len
            End While
            Return Nothing
        End Function

        ' Reads a DER tag and length at pos; on success pos is at the contents, which end at or
        ' before limit.
        Private Shared Function ReadHeader(ByVal der As Byte(), ByRef pos As Integer, ByVal limit As Integer,
                                           ByRef tag As Integer, ByRef len As Integer) As Boolean
            If pos + 2 > limit Then Return False
            tag = der(pos)
            pos += 1
            If (tag And &H1F) = &H1F Then Return False ' multi-byte tags: not in GeneralName
            Dim first As Integer = der(pos)
            pos += 1
            If first < &H80 Then
                len = first
            Else
                Dim n As Integer = first And &H7F
                If n = 0 OrElse n > 3 OrElse pos + n > limit Then Return False
                len = 0
                For i As Integer = 1 To n
                    len = (len << 8) Or der(pos)
                    pos += 1
                Next
            End If
            Return len <= limit - pos
        End Function

    End Class

End Namespace
