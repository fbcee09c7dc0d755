''' <summary>
''' Asks the account of an administrator (user, password, domain) when the current user has no
''' administrator rights. OK with every field filled in stores them in main.newUserLoginName,
''' newUserLoginPwd and newUserLoginDomain; Cancel leaves them as they are.
''' </summary>
Public Class frmChangeUser

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmChangeUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = frm_Change_User_Title
        lblMessage.Text = frm_Change_User_lbl_Message
        lblUser.Text = frm_Change_User_lbl_User
        lblPwd.Text = frm_Change_User_lbl_Pwd
        lblDomain.Text = frm_Change_User_lbl_Domain
        btnOk.Text = frm_Change_User_btn_Ok
        btnAnnulla.Text = frm_Change_User_btn_Annulla
        Utility.ForceForegroundWindow(Me.Handle)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If txtUser.Text.Trim() = "" OrElse txtPwd.Text = "" OrElse txtDomain.Text.Trim() = "" Then
            MsgBox(frm_Change_User_msg_complete_fields, MsgBoxStyle.Exclamation, frm_Change_User_Title)
        Else
            newUserLoginName = txtUser.Text.Trim()
            newUserLoginPwd = txtPwd.Text
            newUserLoginDomain = txtDomain.Text.Trim()
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

End Class
