Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Principal

''' <summary>
''' Runs the thread as another Windows account ("DOMAIN\user" or "user") between
''' BeginImpersonation and EndImpersonation, through advapi32's LogonUser. A wrong account or
''' password makes BeginImpersonation throw a Win32Exception; where advapi32 is missing (Mono) the
''' call throws DllNotFoundException. EndImpersonation may always be called, also after a failed
''' BeginImpersonation.
''' </summary>
Public Class AliasAccount
    Private Const LOGON32_LOGON_INTERACTIVE As Integer = 2
    Private Const LOGON32_PROVIDER_DEFAULT As Integer = 0
    Private Const SECURITY_IMPERSONATION As Integer = 2

    Private Declare Auto Function LogonUser Lib "advapi32.dll" (ByVal lpszUsername As String, ByVal lpszDomain As String, ByVal lpszPassword As String, ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, ByRef phToken As IntPtr) As Boolean
    Private Declare Function DuplicateToken Lib "advapi32.dll" (ByVal ExistingTokenHandle As IntPtr, ByVal SECURITY_IMPERSONATION_LEVEL As Integer, ByRef DuplicateTokenHandle As IntPtr) As Boolean
    Private Declare Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Boolean

    Private m_user As String
    Private m_domain As String
    Private m_password As String
    Private m_token As IntPtr = IntPtr.Zero
    Private m_dupToken As IntPtr = IntPtr.Zero
    Private m_context As WindowsImpersonationContext

    Public Sub New(ByVal user As String, ByVal password As String)
        Dim parti() As String = user.Split("\"c)
        If parti.Length > 1 Then
            m_domain = parti(0)
            m_user = parti(1)
        Else
            m_domain = Nothing
            m_user = user
        End If
        m_password = password
    End Sub

    Public Sub BeginImpersonation()
        If Not LogonUser(m_user, m_domain, m_password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, m_token) Then
            Throw New Win32Exception(Marshal.GetLastWin32Error())
        End If
        If Not DuplicateToken(m_token, SECURITY_IMPERSONATION, m_dupToken) Then
            Throw New Win32Exception(Marshal.GetLastWin32Error())
        End If
        m_context = New WindowsIdentity(m_dupToken).Impersonate()
    End Sub

    Public Sub EndImpersonation()
        If m_context IsNot Nothing Then
            m_context.Undo()
            m_context = Nothing
        End If
        If m_dupToken <> IntPtr.Zero Then
            CloseHandle(m_dupToken)
            m_dupToken = IntPtr.Zero
        End If
        If m_token <> IntPtr.Zero Then
            CloseHandle(m_token)
            m_token = IntPtr.Zero
        End If
    End Sub

End Class
