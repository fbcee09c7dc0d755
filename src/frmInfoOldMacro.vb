''' <summary>
''' Shown by the agent when the toolbar is installed and logins recorded on the desktop (not from
''' the Smart Panel) exist. NoViewForm is the "do not show again" choice; the agent saves it in
''' configMnk.InfoOldMacro.
''' </summary>
Public Class frmInfoOldMacro

    ''' <summary>True when the user asked not to see this message again.</summary>
    Public NoViewForm As Boolean

    Private Sub frmInfoOldMacro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = main.icoForm
        Me.Text = main.strProductName
        lblTitle.Text = main.frm_InfoOldMacro_title
        chkNoView.Text = main.str_NOShowMessage
        btnOk.Text = "OK"
        picInfo.Image = main.imgInfo
        NoViewForm = False
        Utility.ForceForegroundWindow(Me.Handle)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        NoViewForm = chkNoView.Checked
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
