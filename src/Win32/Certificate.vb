Imports System.Runtime.InteropServices

Namespace Win32
''' <summary>
''' These are shared crypt32 declarations for certificate stores. Handles returned by the open
''' functions are closed with CertCloseStore, and certificate contexts are released with
''' CertFreeCertificateContext.
''' </summary>
Class Certificate
    ''' <summary>
    ''' The store provider is passed as an IntPtr so that predefined provider constants can be used,
    ''' and pvPara is marshalled as an ANSI string.
    ''' </summary>
    <DllImport("crypt32.dll", _
       CharSet:=CharSet.Ansi)> _
    Public Overloads Shared Function CertOpenStore( _
        ByVal lpszStoreProvider As IntPtr, _
        ByVal dwMsgAndCertEncodingType As Integer, _
        ByVal hCryptProv As Integer, _
        ByVal dwFlags As Integer, _
        ByVal pvPara As String) As IntPtr
    End Function

    ''' <summary>
    ''' SetLastError lets a zero handle be explained through Marshal.GetLastWin32Error.
    ''' </summary>
    <DllImport("crypt32.dll", _
       SetLastError:=True, _
       CharSet:=CharSet.Auto)> _
    Public Overloads Shared Function CertOpenSystemStore( _
            ByVal hCryptProv As IntPtr, _
            ByVal storename As String) As IntPtr
    End Function

    <DllImport("crypt32.dll", SetLastError:=True)> _
    Public Overloads Shared Function CertCloseStore( _
        ByVal hCertStore As IntPtr, _
        ByVal dwFlags As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Despite the parameter name, the argument is a certificate context pointer, not a store
    ''' handle.
    ''' </summary>
    <DllImport("crypt32.dll", SetLastError:=True)> _
    Public Overloads Shared Function CertFreeCertificateContext( _
        ByVal hCertStore As IntPtr _
        ) As Boolean
    End Function

    ''' <summary>
    ''' dwAddDisposition chooses how a certificate already in the store is handled. ppStoreContext
    ''' may be IntPtr.Zero when the added copy is not needed, and a nonzero result means success.
    ''' </summary>
    <DllImport("crypt32.dll", SetLastError:=True)> _
    Public Overloads Shared Function CertAddCertificateContextToStore( _
        ByVal hCertStore As IntPtr, _
        ByVal pCertContext As IntPtr, _
        ByVal dwAddDisposition As Integer, _
        ByVal ppStoreContext As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' pbCertEncoded must point to unmanaged memory holding cbCertEncoded encoded bytes, and
    ''' IntPtr.Zero is returned on failure.
    ''' </summary>
    <DllImport("crypt32.dll")> _
    Public Overloads Shared Function CertCreateCertificateContext( _
            ByVal dwCertEncodingType As Integer, _
            ByVal pbCertEncoded As IntPtr, _
            ByVal cbCertEncoded As Integer) As IntPtr
    End Function
End Class
End Namespace
