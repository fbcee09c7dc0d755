''' <summary>
''' Il codice licenza è scaduto; il pulsante di assistenza apre la pagina dell'assistenza.
''' </summary>
Public Class frmCodeExipred

    Private Sub frmCodeExipred_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = frm_Expired_title
        lblMessage.Text = frm_Expired_message.Replace("[Belleno]", strProductName)
        btnRichiediHelp.Text = frm_Expired_RichiediHelp
        btnOk.Text = frm_PIN_btn_Insert_Pin_OK
    End Sub

    Private Sub btnRichiediHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRichiediHelp.Click
        IE.IEUtility.ApriBrowser(strAssistenzaUrl)
    End Sub

End Class
