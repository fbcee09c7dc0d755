''' <summary>
''' Nessun token durante l'attivazione: OK riprova, Annulla rinuncia.
''' </summary>
Public Class frmNoTokenFound

    Private Sub frmNoTokenFound_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = strProductName
        lblDescription.Text = frm_NoTokenFound_Description
        btnOk.Text = frm_PIN_btn_Insert_Pin_OK
        btnAnnulla.Text = str_Cancella
    End Sub

End Class
