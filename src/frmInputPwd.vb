''' <summary>
''' Chiede la password del certificato da importare (CBelleno.m_mnuImportPFX_Click). Il chiamante
''' legge Password dopo un esito OK.
''' </summary>
Public Class frmInputPwd

    Public ReadOnly Property Password() As String
        Get
            Return txtPassword.Text
        End Get
    End Property

    Private Sub frmInputPwd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = icoForm
        Me.Text = frm_Agent_mnu_ImportPFX
        lblDescription.Text = frm_InputPwd_Description
        btnOk.Text = frm_PIN_btn_Insert_Pin_OK
        btnAnnulla.Text = frm_PIN_btn_Insert_Pin_Annulla
        Utility.ForceForegroundWindow(Me.Handle)
    End Sub

End Class
