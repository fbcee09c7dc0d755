' Reports whether the current user has administrator rights and gives their Windows account name.
' CheckUserRights treats any system whose name from Utility.VersioneWindows contains "Windows
' 2000" as admin. On other systems it asks UserRights.IsUserAnAdmin.
Imports System.Security.Principal
Imports Belleno.Win32
Imports log4net
Imports Belleno.BellenoUtility

Namespace Sistema
Public Class UserPermission
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    'ritorna vero se si hanno i diritti di amministratore
    Public Shared Function CheckUserRights() As Boolean

        Try

            ' L'implementazione SDK di Windows è inaffidabile perchè con diversi service pack installati i
            ' risultati ottenuti cambiano.

            If Utility.VersioneWindows.IndexOf("Windows 2000") > -1 Then
                Return True
            End If

            Return UserRights.IsUserAnAdmin
        Catch ex As Exception
            ' Nothing is returned after logging, so the function yields False.
            log.Error("#1# Catturata eccezione: " & ex.Message & vbNewLine & "Sorgente eccezione: " & ex.StackTrace)
        End Try

    End Function

    Public Shared Function currentUserData() As String
        On Error Resume Next

        System.AppDomain.CurrentDomain.SetPrincipalPolicy(System.Security.Principal.PrincipalPolicy.NoPrincipal)
        System.AppDomain.CurrentDomain.SetPrincipalPolicy(System.Security.Principal.PrincipalPolicy.WindowsPrincipal)
        Dim principal As WindowsPrincipal = DirectCast(Threading.Thread.CurrentPrincipal, WindowsPrincipal)
        Dim strNomeUtente As String = principal.Identity.Name
        Dim Wi As WindowsIdentity = WindowsIdentity.GetCurrent()
        ' Overwrites the thread principal's name with the process identity's name. Under On Error
        ' Resume Next, a failing step is skipped, so the principal's name can still be returned.
        strNomeUtente = Wi.Name
        Return strNomeUtente

    End Function

End Class
End Namespace
