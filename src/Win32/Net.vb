Imports System.Runtime.InteropServices

Namespace Win32
Class Net
    ''' <summary>
    ''' This returns True when a connection is reported. lpdwFlags receives the connection-type
    ''' bits, and dwReserved must be 0.
    ''' </summary>
    <DllImport("wininet.dll", SetLastError:=True)> _
    Public Shared Function InternetGetConnectedState(ByRef lpdwFlags As Integer, ByVal dwReserved As Integer) As Boolean
    End Function
End Class
End Namespace
