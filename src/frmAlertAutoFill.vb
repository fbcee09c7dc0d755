''' <summary>
''' Asks before a forced fill (BrowserListener.ForceAutofill): the page has one password field but
''' its form was not recognised. OK puts the site (strUrl, the page's domain) on urlForceList, so
''' the forced fill happens, now and on the next visits, without asking.
''' </summary>
Public Class frmAlertAutoFill

    Private ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>Domain of the page to fill.</summary>
    Public strUrl As String

    Private Sub frmAlertAutoFill_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = main.icoForm
        Me.Text = main.str_AutoFillAlertTitle
        lblText.Text = main.str_AutoFillAlert.Replace("[Belleno]", main.strProductName)
        btnOk.Text = "OK"
        btnCancel.Text = main.str_Cancella
        picInfo.Image = main.imgInfo
        Utility.ForceForegroundWindow(Me.Handle)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            TBUtility.AddToUrlList("Forcelist.dat", strUrl)
        Catch ex As Exception
            log.Error("#1# Catturata eccezione: " & ex.Message & vbCrLf & "Sorgente eccezione: " & ex.StackTrace)
        End Try
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
