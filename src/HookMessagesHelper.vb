Imports System.Runtime.InteropServices
Imports Belleno.Win32

''' <summary>
''' La forzatura (Registra nuovo login, Forza login): un hook del mouse di sistema aspetta il clic
''' dell'utente nella finestra scelta; al rilascio del tasto sinistro l'hook si toglie e parte il
''' timer di forzatura, che trova quella finestra in primo piano.
''' </summary>
Public Class HookMessagesHelper
    Private Const WM_LBUTTONUP As Integer = &H202

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private m_hook As IntPtr = IntPtr.Zero
    ' Il delegato resta referenziato finché Windows lo chiama.
    Private m_proc As Hooking.HookProc
    Private m_timer As System.Windows.Forms.Timer

    ''' <summary>
    ''' forzatura è il TIPO_FORZATURA di CBelleno: con 0 (nessuna) non c'è clic da aspettare.
    ''' Un hook già installato è tolto prima.
    ''' </summary>
    Public Sub InstallForceHook(ByVal timer As System.Windows.Forms.Timer, ByVal forzatura As Integer)
        Try
            UninstallForceHook()
            If forzatura = 0 Then Exit Sub
            m_timer = timer
            m_proc = AddressOf MouseProc
            m_hook = Hooking.SetWindowsHookEx(Hooking.HookType.WH_MOUSE_LL, m_proc, Marshal.GetHINSTANCE(GetType(HookMessagesHelper).Module), 0)
            If m_hook = IntPtr.Zero Then log.Error("Hook del mouse non installato: " & Marshal.GetLastWin32Error())
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
    End Sub

    Public Sub UninstallForceHook()
        If m_hook <> IntPtr.Zero Then
            Hooking.UnhookWindowsHookEx(m_hook)
            m_hook = IntPtr.Zero
        End If
    End Sub

    Private Function MouseProc(ByVal code As Int32, ByVal wParam As Int32, ByVal lParam As IntPtr) As Int32
        Dim ret As Int32 = Hooking.CallNextHookEx(m_hook, code, wParam, lParam)
        Try
            If code >= 0 AndAlso wParam = WM_LBUTTONUP AndAlso m_hook <> IntPtr.Zero Then
                UninstallForceHook()
                m_timer.Start()
            End If
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        Return ret
    End Function
End Class
