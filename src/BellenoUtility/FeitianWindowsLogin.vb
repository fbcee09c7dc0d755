' Declares native entry points in two DLLs. The first installs, uninstalls or checks a Windows
' logon module, with an authentication mode chosen at install. The second sets that mode and
' lists, adds, re-passwords or removes stored user credentials. Every function returns the native
' Integer as is.
Namespace BellenoUtility
Friend Class FeitianWindowsLogin
    ''' <summary>
    ''' Values follow declaration order: AUTH_MANUAL is 0, AUTH_HARDWARE is 1, AUTH_BOTH is 2.
    ''' </summary>
    Public Enum GINA_AUTHMODE
        AUTH_MANUAL
        AUTH_HARDWARE
        AUTH_BOTH
    End Enum

    Public Structure UserInfo
        Dim UserName As String
        Dim UserPwd As String
        Dim UserDomain As String
    End Structure

    Public Declare Function InstallG Lib "instGina.dll" _
    Alias "esa_InstallGina" (ByVal GINA_AUTHMODE As Integer) As Integer

    Public Declare Function UninstallG Lib "instGina.dll" _
    Alias "esa_UninstallGina" () As Integer

    Public Declare Function IsInstalledG Lib "instGina.dll" _
    Alias "esa_IsInstalledGina" () As Integer

    Public Declare Function AuthModeG Lib "HCGina.dll" _
    Alias "AuthenticationMode" (ByVal nMode As GINA_AUTHMODE) As Integer

    Public Declare Function DisplayUsersG Lib "HCGina.dll" _
    Alias "DisplayUserList" (ByVal pUserList As IntPtr) As Integer

    Public Declare Function AddUserG Lib "HCGina.dll" _
    Alias "AddUser" (ByVal strUserName As String, ByVal strPwd As String, ByVal strDomain As String) As Integer

    Public Declare Function ChangePasswordG Lib "HCGina.dll" _
    Alias "ChangePassword" (ByVal strUserName As String, ByVal strPwd As String, ByVal strDomain As String, ByVal strNewPwd As String) As Integer

    ''' <summary>
    ''' UserList and nUsers are passed ByRef, so the native call can write back a user record and a
    ''' count.
    ''' </summary>
    Public Declare Function RemoveUserG Lib "HCGina.dll" Alias "RemoveUser" (ByVal strUserName As String, ByVal strDomain As String, ByRef UserList As UserInfo, ByRef nUsers As Integer) As Integer
End Class
End Namespace
