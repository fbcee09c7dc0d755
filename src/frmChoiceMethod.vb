''' <summary>
''' Asks where a backup goes or a restore comes from. CBackupRestore.GetSupport reads
''' typeDestination after OK: 0 the online server, 1 a folder (its SUPPORT enum). Closing the
''' window cancels.
''' </summary>
Public Class frmChoiceMethod

    Public typeDestination As Integer

    Private Sub frmChoiceMethod_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = frm_ChoiceMethod_Title
        lblText.Text = frm_ChoiceMethod_Text
        btnServer.Text = frm_ChoiceMethod_Btn1
        btnFolder.Text = frm_ChoiceMethod_Btn2
    End Sub

    Private Sub btnServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnServer.Click
        typeDestination = 0
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolder.Click
        typeDestination = 1
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
