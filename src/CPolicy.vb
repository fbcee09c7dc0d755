Option Explicit On

Imports System.Net
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Implements the older ICertificatePolicy interface, which is asked about each server certificate;
''' any nonzero problem code makes CheckValidationResult refuse the connection.
''' </summary>
Public Class CPolicy
    Implements ICertificatePolicy

    Public Function CheckValidationResult(ByVal srvPoint As ServicePoint, _
        ByVal cert As X509Certificate, ByVal request As WebRequest, _
        ByVal certificateProblem As Integer) As Boolean _
        Implements ICertificatePolicy.CheckValidationResult
        'Accept the certificate only if no problem was reported.
        Return certificateProblem = 0
    End Function
End Class

Public Class CPolicy20

    ''' <summary>
    ''' Applies the same rule through the RemoteCertificateValidationCallback signature: any
    ''' SslPolicyErrors flag, such as a name mismatch or an untrusted chain, makes the result False.
    ''' </summary>
    Public Shared Function ValidateCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

End Class
