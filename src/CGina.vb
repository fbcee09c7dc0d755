''' <summary>
''' Token logon for Windows in the token edition: the same module as the mobile edition's
''' (CMobile.installGINA/uninstallGINA from the application folder: sgina.dll as the Winlogon
''' GinaDLL, or the credential provider through MnkServices.exe on Vista), and the users the token
''' keeps for the current PIN.
''' </summary>
Public Class CGina
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' True when installed. Otherwise code holds the failure as CMobile.installGINA gives it
    ''' (negative: -10 a GinaDLL is already set, -11..-17 and -1 the exception met; on Vista the
    ''' installer's exit code). -CConst.GINA_FILE_ERROR_PWDERR, which EnableDisableWinLogin
    ''' reads as a wrong user or password, is never produced here: installing checks no account.
    ''' </summary>
    Public Shared Function GinaInstall(ByRef code As Integer) As Boolean
        Try
            code = CMobile.installGINA(Application.StartupPath)
            If code = CConst.GINA_FILE_ERROR_SUCCESS Then Return True
            log.Error("GinaInstall - errore: " & code.ToString)
            Return False
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            code = CConst.GINA_FILE_ERROR_GENERALIE
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when the token keeps a user for the current PIN.
    ''' </summary>
    Public Shared Function SomeUsers() As Boolean
        Return CMobile.SomeUsers()
    End Function

    ''' <summary>
    ''' True when the module was removed (GinaDLL deleted, or the credential provider
    ''' unregistered); False also when none was installed.
    ''' </summary>
    Public Shared Function GinaUnistall() As Boolean
        Try
            Dim code As Integer = CMobile.uninstallGINA(Application.StartupPath)
            If code = CConst.GINA_FILE_ERROR_SUCCESS Then Return True
            log.Error("GinaUnistall - errore: " & code.ToString)
            Return False
        Catch ex As Exception
            log.Error("#2# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
            Return False
        End Try
    End Function

End Class
