Imports System.Runtime.InteropServices

Namespace Win32
''' <summary>
''' RegisterHotKey returns nonzero on success, and WM_HOTKEY messages then go to hWnd.
''' UnregisterHotKey needs the same hWnd and id. An atom from GlobalAddAtom gives a unique id and
''' should be deleted only after the hotkey is unregistered.
''' </summary>
Class HotKeyManager
    ' RegisterHotKeyAPI
    <DllImport("user32.dll")> _
    Public Shared Function RegisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifier As Integer, ByVal vk As Integer) As Integer
    End Function

    ' UnRegisterHotKeyAPI
    <DllImport("user32.dll")> _
    Public Shared Function UnregisterHotKey(ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean
    End Function

    ' GlobalAddAtom System Call
    <DllImport("Kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function GlobalAddAtom(ByVal lpString As String) As IntPtr
    End Function

    ' GlobalDeleteAtom System Call
    <DllImport("Kernel32.dll", ExactSpelling:=True, SetLastError:=True)> _
    Public Shared Function GlobalDeleteAtom(ByVal nAtom As IntPtr) As IntPtr
    End Function

End Class
End Namespace
