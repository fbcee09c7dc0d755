Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices

Namespace Win32
Class SO
    ''' <summary>
    ''' dwOSVersionInfoSize must be set to Marshal.SizeOf of this structure before calling
    ''' GetVersionEx. szCSDVersion is a fixed 128-character inline buffer to match the native
    ''' layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Structure OSVERSIONINFO
        Dim dwOSVersionInfoSize As Int32
        Dim dwMajorVersion As Int32
        Dim dwMinorVersion As Int32
        Dim dwBuildNumber As Int32
        Dim dwPlatformId As Int32
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> <VBFixedString(128)> Dim szCSDVersion As String
    End Structure

    <DllImport("kernel32")> _
    Public Shared Function GetVersionEx(ByRef lpVersionInformation As OSVERSIONINFO) As Boolean
    End Function

    ''' <summary>
    ''' What lpvParam means depends on uAction. fuWinIni controls whether a change is saved and
    ''' broadcast, and a nonzero return means success.
    ''' </summary>
    <DllImport("user32")> _
    Public Shared Function SystemParametersInfo( _
           ByVal uAction As System.Int32, _
           ByVal uParam As System.Int32, _
           ByVal lpvParam As System.IntPtr, _
           ByVal fuWinIni As Int32 _
          ) As Int32

    End Function
End Class
End Namespace
