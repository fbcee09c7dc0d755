Public Class frmWarningRec
    ''' <summary>
    ''' Commits only when a name was typed: the name goes to activeLabel and blnSalvaRegistrazione
    ''' is set before closing, while an empty box just takes focus back and the form stays open.
    ''' </summary>
    Private Sub btnFine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFine.Click
        If txtNomeMacro.Text <> "" Then
            activeLabel = txtNomeMacro.Text
            blnSalvaRegistrazione = True
            Me.Close()
        Else
            txtNomeMacro.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears both shared values before closing, so no name and no save request are left behind.
    ''' </summary>
    Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click

        blnSalvaRegistrazione = False
        activeLabel = ""
        Me.Close()

    End Sub

    Private Sub txtNomeMacro_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNomeMacro.KeyPress
        ' Enter (character 13) acts as the finish button, with the key event args passed in place
        ' of click args.
        If e.KeyChar = Chr(13) Then
            btnFine_Click(Nothing, e)
        End If
    End Sub

    Private Sub frmWarningRec_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim blnAppo As Boolean = ForceForegroundWindow(Me.Handle)

        Call LoadImageStyle(32, configMnk.IconStyle)

        Call Me.localize()
        ' The form opens showing only the warning and the wizard button; the name box and finish
        ' button appear after btnWizard_Click.
        btnFine.Visible = False
        btnWizard.Visible = True
        txtNomeMacro.Visible = False
        Me.Icon = icoForm

    End Sub

    Private Sub btnWizard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWizard.Click
        ' Any error in these steps is skipped and the next line still runs.
        On Error Resume Next
        lblRecMessage.Text = frm_Warning_Rec_lbl_LabelMessage
        btnWizard.Visible = False
        btnFine.Visible = True
        txtNomeMacro.Visible = True
        txtNomeMacro.Text = activeLabel
        txtNomeMacro.Focus()
        ' Puts the caret after the last character of the prefilled name.
        txtNomeMacro.SelectionStart = Len(txtNomeMacro.Text)
    End Sub

    Sub localize()
        Me.Text = frm_Warning_Rec_title
        lblRecMessage.Text = frm_Warning_Rec_lbl_WarningMessage
        btnAnnulla.Text = frm_Warning_Rec_btn_Annulla
        btnWizard.Text = frm_Warning_Rec_btn_Wizard_1
        btnFine.Text = frm_Warning_Rec_btn_Wizard_2
    End Sub

    Sub LoadImageStyle(ByVal px As Short, ByVal theme As String)
        ' With the call from Load, px 32 and theme T give resource name "form_zoom_32_T".
        PctBoxRecMessage.Image = CImage.GetResource("form_zoom_" & px & "_" & theme)
    End Sub
End Class
