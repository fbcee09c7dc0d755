' Opens a new, visible Internet Explorer instance through COM, navigates it to the given URL, and
' then forces its top-level window, taken from the HWND property, to the foreground; any error is
' logged and not rethrown.
Namespace IE
Public Class IEUtility

    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Shared Sub ApriBrowser(ByVal strUrl As String)
        Dim objIE As SHDocVw.IWebBrowserApp
        Dim browser As SHDocVw.InternetExplorerClass

        Try
            browser = New SHDocVw.InternetExplorerClass
            objIE = browser

            objIE.Visible = True

            objIE.Navigate(strUrl, Nothing, Nothing, Nothing, Nothing)
            Dim IEptr As New IntPtr(objIE.HWND)
            Utility.ForceForegroundWindow(IEptr)
        Catch ex As Exception
            log.Error("#118# Catturata eccezione: " + ex.Message + vbCrLf + "Sorgente eccezione: " + ex.StackTrace)
        End Try

    End Sub

End Class
End Namespace
