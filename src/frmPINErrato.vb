''' <summary>
''' Dopo un PIN errato: la richiesta di riprovare, i tentativi rimasti in questa sessione
''' (Tentativi_Parziali) e quelli rimasti prima del blocco (Tentativi_Totali).
''' </summary>
Public Class frmPINErrato
    Public Tentativi_Parziali As Integer
    Public Tentativi_Totali As Integer
    Public Request As String

    Private Sub frmPINErrato_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = frm_PIN_msg_Wrong_PIN
        picErrore.Image = imgError
        lblRequest.Text = Request
        lblTentativi.Text = frm_PIN_Errato_lbl_pin_left_Message & " " & Tentativi_Parziali & " " & frm_PIN_Errato_lbl_pin_center_Message & _
            " " & Tentativi_Totali & " " & frm_PIN_Errato_lbl_pin_right_Message
        btnOk.Text = frm_PIN_btn_Insert_Pin_OK
    End Sub

End Class
