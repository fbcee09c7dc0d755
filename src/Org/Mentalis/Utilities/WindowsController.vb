' Shuts down, restarts, logs off, suspends or hibernates Windows through the Win32 calls declared
' here. The public ExitWindows sends Suspend and Hibernate to SuspendSystem. Every other
' RestartOptions value becomes ExitWindowsEx flags, after EnableToken has enabled the shutdown
' privilege in the process token. CheckEntryPoint probes a DLL export before an optional API is
' used. A failed OpenProcessToken, LookupPrivilegeValue, AdjustTokenPrivileges, ExitWindowsEx or
' SetSuspendState call raises a PrivilegeException, with its text from FormatError.
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Org.Mentalis.Utilities

Public Class WindowsController
#Region "Win32 Constant Definitions"

    ''' <summary>
    ''' EWX_FORCE is ORed into the ExitWindowsEx flags only when a forced exit is requested.
    ''' </summary>
    Private Const TOKEN_ADJUST_PRIVILEGES As Int32 = &H20
    Private Const TOKEN_QUERY As Int32 = &H8
    Private Const SE_PRIVILEGE_ENABLED As Int32 = &H2
    Private Const FORMAT_MESSAGE_FROM_SYSTEM As Int32 = &H1000
    Private Const EWX_FORCE As Int32 = &H4

#End Region

#Region "External Method Declarations"

    ''' <summary>
    ''' The A aliases bind the ANSI entry points, so String arguments are marshaled as ANSI text.
    ''' </summary>
    Private Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As IntPtr

    Private Declare Function FreeLibrary Lib "kernel32" (ByVal hLibModule As IntPtr) As Int32

    Private Declare Function GetProcAddress Lib "kernel32" (ByVal hModule As IntPtr, ByVal lpProcName As String) As IntPtr

    Private Declare Function SetSuspendState Lib "powrprof" (ByVal Hibernate As Int32, ByVal ForceCritical As Int32, ByVal DisableWakeEvent As Int32) As Int32

    Private Declare Function OpenProcessToken Lib "advapi32" (ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Int32, ByRef TokenHandle As IntPtr) As Int32

    Private Declare Function LookupPrivilegeValue Lib "advapi32" Alias "LookupPrivilegeValueA" (ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As LUID) As Int32

    Private Declare Function AdjustTokenPrivileges Lib "advapi32" (ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Int32, ByRef NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Int32 _
    , ByRef PreviousState As TOKEN_PRIVILEGES, ByRef ReturnLength As Int32) As Int32

    Private Declare Function ExitWindowsEx Lib "user32" (ByVal uFlags As Int32, ByVal dwReserved As Int32) As Int32

    Private Declare Function FormatMessage Lib "kernel32" Alias "FormatMessageA" (ByVal dwFlags As Int32, ByVal lpSource As IntPtr, ByVal dwMessageId As Int32, ByVal dwLanguageId As Int32, ByVal lpBuffer As StringBuilder, ByVal nSize As Int32 _
    , ByVal Arguments As Int32) As Int32

#End Region

#Region "Exit Windows Method"

    ''' <summary>
    ''' CType to Int32 selects the protected Int32 overload rather than recursing into this one, so
    ''' any value other than Suspend or Hibernate goes straight to ExitWindowsEx as flags.
    ''' </summary>
    Public Shared Sub ExitWindows(ByVal how As RestartOptions, ByVal force As Boolean)
        Select Case how
            Case RestartOptions.Suspend
                SuspendSystem(False, force)
            Case RestartOptions.Hibernate
                SuspendSystem(True, force)
            Case Else
                ExitWindows(CType(how, Int32), force)
        End Select
    End Sub

    Protected Shared Sub ExitWindows(ByVal how As Int32, ByVal force As Boolean)
        ' ExitWindowsEx refuses shutdown and restart unless the shutdown privilege is enabled in
        ' the process token, so this must run first.
        EnableToken("SeShutdownPrivilege")
        ' Example: Reboot (2) with force gives 2 Or 4 = 6.
        If force Then how = how Or EWX_FORCE
        If ExitWindowsEx(how, 0) = 0 Then
            ' Declare statements record the last Win32 error, so GetLastWin32Error returns the
            ' code ExitWindowsEx left.
            Throw New PrivilegeException(FormatError(Marshal.GetLastWin32Error()))
        End If
    End Sub

    Protected Shared Sub EnableToken(ByVal privilege As String)
        ' On non-NT platforms, or when advapi32 lacks AdjustTokenPrivileges, nothing is adjusted
        ' and no error is raised.
        Dim [error] As Boolean = (System.Environment.OSVersion.Platform <> PlatformID.Win32NT OrElse Not CheckEntryPoint("advapi32.dll", "AdjustTokenPrivileges"))
        If [error] Then
            'ignore, max compatibility        
        Else
            Dim proc As IntPtr = System.Diagnostics.Process.GetCurrentProcess().Handle
            Dim token As IntPtr
            If OpenProcessToken(proc, TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, token) = 0 Then Throw New PrivilegeException(FormatError(Marshal.GetLastWin32Error()))

            Dim tokenLuid As LUID
            If LookupPrivilegeValue("", privilege, tokenLuid) = 0 Then Throw New PrivilegeException(FormatError(Marshal.GetLastWin32Error()))
            Dim NewState As New TOKEN_PRIVILEGES
            Dim PreviousState As New TOKEN_PRIVILEGES
            NewState.PrivilegeCount = 1
            NewState.Privileges.Attributes = SE_PRIVILEGE_ENABLED
            NewState.Privileges.pLuid = tokenLuid
            ' With Pack 1 one entry is 12 bytes (8-byte LUID plus 4-byte attributes) after a
            ' 4-byte count. PreviousState is new, so returnLength starts at 4 + 12 * 0 = 4. The
            ' buffer length passed is 4 + 12 * 1 = 16.
            Dim returnLength As Int32 = 4 + 12 * PreviousState.PrivilegeCount
            ' Passing 0 for DisableAllPrivileges changes only the listed privilege.
            If AdjustTokenPrivileges(token, 0, NewState, 4 + 12 * NewState.PrivilegeCount, PreviousState, returnLength) = 0 Then Throw New PrivilegeException(FormatError([Marshal].GetLastWin32Error()))
        End If
    End Sub

#End Region


#Region "Suspend System Method"

    Protected Shared Sub SuspendSystem(ByVal hibernate As Boolean, ByVal force As Boolean)
        ' Probing first turns a missing powrprof.dll or export into PlatformNotSupportedException;
        ' IIf maps the Booleans to 1 and 0.
        If Not CheckEntryPoint("powrprof.dll", "SetSuspendState") Then Throw New PlatformNotSupportedException("The SetSuspendState method is not supported on this system!")
        ' The third argument 0 keeps wake events enabled. Zero means the system refused, as in
        ' ExitWindows.
        If SetSuspendState(CInt(IIf(hibernate, 1, 0)), CInt(IIf(force, 1, 0)), 0) = 0 Then Throw New PrivilegeException(FormatError(Marshal.GetLastWin32Error()))
    End Sub

#End Region


#Region "Method Availability Checker"

    Protected Shared Function CheckEntryPoint(ByVal library As String, ByVal method As String) As Boolean
        ' The library is freed on both paths; False means the DLL did not load or lacks the
        ' export.
        Dim ptr As IntPtr = LoadLibrary(library)
        If Not ptr.Equals(IntPtr.Zero) Then
            If Not GetProcAddress(ptr, method).Equals(IntPtr.Zero) Then
                FreeLibrary(ptr)
                Return True
            End If
            FreeLibrary(ptr)
        End If
        Return False
    End Function

#End Region


#Region "Private Error Resolving Method"

    Protected Shared Function FormatError(ByVal number As Int32) As String
        Try
            ' At most 255 characters are written; the fallback text is used only when the call
            ' throws.
            Dim buffer As New StringBuilder(&HFF)
            FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, IntPtr.Zero, number, 0, buffer, buffer.Capacity, 0)
            Return buffer.ToString()
        Catch e As Exception
            Return "Unspecified error [" + number.ToString() + "]"
        End Try
    End Function

#End Region

End Class

#Region "Enumeration for various restart methods"
''' <summary>
''' LogOff, ShutDown, Reboot and PowerOff are the Win32 EWX flags; Suspend and Hibernate are not.
''' </summary>
Public Enum RestartOptions
    LogOff = 0
    ShutDown = 1
    Reboot = 2
    PowerOff = 8
    ''' <summary>
    ''' Negative values never reach ExitWindowsEx, because the public ExitWindows routes them to
    ''' SetSuspendState.
    ''' </summary>
    Suspend = -1
    Hibernate = -2
End Enum

<StructLayout(LayoutKind.Sequential, Pack:=1)> _
Public Structure LUID
    Public LowPart As Int32
    Public HighPart As Int32
End Structure

<StructLayout(LayoutKind.Sequential, Pack:=1)> _
Public Structure LUID_AND_ATTRIBUTES
    Public pLuid As LUID
    Public Attributes As Int32
End Structure

''' <summary>
''' With Pack 1 this is 16 bytes holding one inline entry, so PrivilegeCount must stay 1.
''' </summary>
<StructLayout(LayoutKind.Sequential, Pack:=1)> _
Public Structure TOKEN_PRIVILEGES
    Public PrivilegeCount As Int32
    Public Privileges As LUID_AND_ATTRIBUTES
End Structure

#End Region

End Namespace
