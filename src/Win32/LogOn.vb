Imports System.Runtime.InteropServices

Namespace Win32
Class LogOn

    ''' <summary>
    ''' On success phToken receives a token that the caller must release with CloseHandle.
    ''' SetLastError preserves the failure code for Marshal.GetLastWin32Error.
    ''' </summary>
    <DllImport("advapi32.dll", SetLastError:=True)> _
    Public Shared Function LogonUser(ByVal lpszUsername As String, _
                        ByVal lpszDomain As String, _
                        ByVal lpszPassword As String, _
                        ByVal dwLogonType As Integer, _
                        ByVal dwLogonProvider As Integer, _
                        ByRef phToken As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' This turns an error code into text passed back through the ByRef lpBuffer. It returns the
    ''' number of characters written, or zero on failure.
    ''' </summary>
    <DllImport("kernel32.dll")> _
    Public Shared Function FormatMessage(ByVal dwFlags As Integer, _
                        ByRef lpSource As IntPtr, _
                        ByVal dwMessageId As Integer, _
                        ByVal dwLanguageId As Integer, _
                        ByRef lpBuffer As String, _
                        ByVal nSize As Integer, _
                        ByRef Arguments As IntPtr) As Integer
    End Function

    <DllImport("kernel32.dll", SetLastError:=True)> _
    Public Shared Function CloseHandle(ByVal handle As IntPtr) As Boolean
    End Function

End Class
End Namespace
