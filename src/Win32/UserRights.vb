Imports System.Runtime.InteropServices

Namespace Win32
Class UserRights
    ''' <summary>
    ''' This returns True when the current user belongs to the Administrators group.
    ''' </summary>
    <DllImport("shell32.dll")> _
    Public Shared Function IsUserAnAdmin() As Boolean
    End Function
End Class
End Namespace
