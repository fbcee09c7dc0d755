Imports System.Runtime.InteropServices
Namespace Win32
''' <summary>
''' The journal hooks' record: EVENTMSG, the message a WH_JOURNALRECORD hook receives and a
''' WH_JOURNALPLAYBACK hook hands back (Integer fields, as the 32-bit process these Declares are
''' written for).
''' </summary>
Public Class Hook
    Public Structure typEventMsg
        Public message As Integer
        Public paramL As Integer
        Public paramH As Integer
        Public time As Integer
        Public hwnd As Integer
    End Structure
End Class

Class Hooking
    Public Enum HookType
        ''' <summary>
        ''' Windows NT/2000/XP: Installs a hook procedure that records input messages posted to the system message queue. This hook is useful for recording macros. For more information, see the JournalRecordProc hook procedure.
        ''' </summary>
        WH_JOURNALRECORD = 0
        ''' <summary>
        ''' Installs a hook procedure that posts messages previously recorded by a WH_JOURNALRECORD hook procedure. For more information, see the JournalPlaybackProc hook procedure.
        ''' </summary>
        WH_JOURNALPLAYBACK = 1
        WH_KEYBOARD_LL = 13
        WH_MOUSE_LL = 14
    End Enum

    ''' <summary>
    ''' The HookProcedureDelegate type defines a pointer to this callback
    ''' function. MouseHookProc is a placeholder for the name of the
    ''' callback function.
    ''' </summary>
    Public Delegate Function HookProc( _
                    ByVal code As Int32, _
                    ByVal wParam As Int32, _
                    ByVal lParam As IntPtr) As Int32

    ''' <summary>
    ''' Installs an application-defined hook procedure into a hook chain. You would 
    ''' install        a hook procedure to monitor the system for certain types
    ''' of events. These events are associated either with a specific thread or with
    ''' all threads in the same desktop as the calling thread
    ''' </summary>
    ''' <param name="hookId">
    ''' [in] Specifies the type of hook procedure to be installed. 
    ''' This parameter can be one of the following values. 
    ''' </param>
    ''' <param name="hookFunc">
    ''' [in] Pointer to the hook procedure. If the threadId parameter 
    ''' is zero or specifies the identifier of a thread created by a 
    ''' different process, the hookFunc parameter must point to a hook procedure 
    ''' in a dynamic-link library (DLL). Otherwise, hookFunc can point to a hook 
    ''' procedure in the code associated with the current process. 
    ''' </param>
    ''' <param name="hInstance">
    ''' [in] Handle to the DLL containing the hook procedure pointed to by the 
    ''' hookFunc parameter. The hInstance parameter must be set to NULL if the threadId 
    ''' parameter specifies a thread created by the current process and if 
    ''' the hook procedure is within the code associated with the current process. 
    ''' </param>
    ''' <param name="threadId">
    ''' [in] Specifies the identifier of the thread with which the hook 
    ''' procedure is to be associated. If this parameter is zero, the hook 
    ''' procedure is associated with all existing threads running in the same 
    ''' desktop as the calling thread. 
    ''' </param>
    ''' <returns>
    ''' <para>
    ''' If the function succeeds, the return value is the handle to the hook
    '''	procedure.
    ''' </para>
    ''' <para>
    ''' If the function fails, the return value is NULL. To get extended error
    ''' information, call GetLastError.
    ''' </para>
    ''' </returns>
    <DllImport("user32.dll", CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function SetWindowsHookEx( _
                        ByVal hookId As HookType, _
                        ByVal hookFunc As HookProc, _
                        ByVal hInstance As IntPtr, _
                        ByVal threadId As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Passes the hook information to the next hook procedure in the current 
    ''' hook chain. A hook procedure can call this function either before or 
    ''' after processing the hook information. 
    ''' </summary>
    ''' <param name="hookId">
    ''' [in] Handle to the current hook. The value of this parameter is 
    ''' returned by the SetWindowsHookEx function when the lpfn parameter 
    ''' points to the MouseHookProc procedure. 
    ''' </param>
    ''' <param name="code">
    ''' [in] Specifies the hook code passed to the MouseHookProc procedure. 
    ''' </param>
    ''' <param name="wParam">
    ''' [in] W Long.
    ''' </param>
    ''' <param name="lParam">
    ''' [in] L Long.
    ''' </param>
    ''' <returns>
    ''' <para>
    ''' This value is returned by the MouseHookProc procedure.
    ''' </para>
    ''' <para>
    ''' If it succeeds, the return value is nonzero.
    ''' </para>
    ''' <para>
    ''' If it fails, the return value is zero. To get extended error information,
    ''' call GetLastError.
    ''' </para>
    ''' </returns>
    <DllImport("user32.dll", CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function CallNextHookEx( _
                        ByVal hookId As IntPtr, _
                        ByVal code As Int32, _
                        ByVal wParam As Int32, _
                        ByVal lParam As IntPtr) As Int32
    End Function

    'We could overload the CallNextHookEx method like this:

    <DllImport("user32.dll", CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function CallNextHookEx( _
            ByVal hHook As Int32, _
            ByVal nCode As Int32, _
            ByVal wParam As Int32, _
            ByVal lParam As Hook.typEventMsg) As Int32

    End Function

    ''' <summary>
    ''' Removes a hook procedure installed in a hook chain by the
    ''' SetWindowsHookEx function.
    ''' </summary>
    ''' <param name="hookId">
    ''' [in] Handle to the hook to be removed. This parameter is a hook handle
    ''' obtained by a previous call to SetWindowsHookEx.
    ''' </param>
    ''' <returns>
    ''' <para>
    ''' If the function succeeds, the return value is nonzero.
    ''' </para>
    ''' <para>
    ''' If the function fails, the return value is zero. To get extended
    ''' error information, call GetLastError.
    ''' </para>
    ''' </returns>
    <DllImport("user32.dll", CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function UnhookWindowsHookEx( _
                        ByVal hookId As IntPtr _
                        ) As Int32
    End Function

    <DllImport("user32.dll", CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function UnhookWindowsHookEx(ByVal hookId As Int32) As Int32
    End Function

    'Simulazione Tastiera
    <DllImport("user32.dll", SetLastError:=True)> _
    Public Shared Function SendInput(ByVal cInputs As Int32, ByVal pInputs As IntPtr, ByVal cbSize As Int32) As Int32
    End Function

    ' Note that in the call to this function I changed 
    ' the type of lpdwProcessId from UInt32 to IntPtr
    <DllImport("user32")> _
    Public Shared Function GetWindowThreadProcessId(ByVal hwnd As IntPtr, ByRef lpdwProcessId As IntPtr) As IntPtr
    End Function
End Class
End Namespace
