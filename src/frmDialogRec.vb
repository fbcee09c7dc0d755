''' <summary>
''' Form che mostra a video la finestra con il messaggio che 
''' appare al raggiungimento dei limiti di tempo minimo di registrazione macro
''' </summary>
Public Class frmDialogRec

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Supporto multilingua
    Public Sub localize()
        Me.Text = main.frm_Dialog_Rec_title
        Me.lblRecMessage.Text = main.frm_Dialog_Rec_lbl_StdMessage
        Me.btnAnnulla.Text = main.frm_dialog_rec_btn_Annulla
        Me.btnWizard.Text = main.frm_Dialog_Rec_btn_Wizard_1
        Me.btnFine.Text = main.frm_Dialog_Rec_btn_Wizard_2
    End Sub


    ''' <summary>
    ''' Load opens on the first step: the diskette image, the wizard button shown, the name box
    ''' hidden, and the shared save flag set to True.
    ''' </summary>
    Private Sub frmDialogRec_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Icon = main.icoForm

        LoadImageStyle(32, main.configMnk.IconStyle)

        Me.localize()

        Me.btnFine.Visible = False
        Me.btnWizard.Visible = True
        main.blnSalvaRegistrazione = True
        Me.txtNomeMacro.Visible = False


        ' Forces the dialog in front of other windows.
        Utility.ForceForegroundWindow(Me.Handle)
    End Sub

    Private Sub btnFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFine.Click
        main.blnSalvaRegistrazione = True
        ' An empty name keeps the dialog open and returns focus to the box; a non-empty name is
        ' stored in main.activeLabel.
        If Me.txtNomeMacro.Text <> "" Then
            main.activeLabel = Me.txtNomeMacro.Text
            Me.Close()
        Else
            txtNomeMacro.Focus()
        End If
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        ' Cancelling clears both the shared save flag and the shared label before closing.
        main.blnSalvaRegistrazione = False
        main.activeLabel = ""
        Me.Close()
    End Sub

    Private Sub btnWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWizard.Click
        ' Lets the remaining steps run even if the image resource cannot be loaded.
        On Error Resume Next
        Me.PctBoxRecMessage.Image = CImage.GetResource("pencil_save_" & 32 & "_" & main.configMnk.IconStyle)
        Me.lblRecMessage.Text = main.frm_Dialog_Rec_lbl_LabelMessage

        Me.btnWizard.Visible = False
        Me.btnFine.Visible = True
        Me.txtNomeMacro.Visible = True
        Me.txtNomeMacro.Text = main.activeLabel
        Me.txtNomeMacro.Focus()
        ' The box is filled with the current label and the caret is put at its end, ready for the
        ' user to append text.
        Me.txtNomeMacro.SelectionStart = Len(Me.txtNomeMacro.Text)
    End Sub

    Public Sub LoadImageStyle(ByVal px As Int16, ByVal theme As String)
        ' Resource names follow "diskette_<px>_<theme>"; for example, 32 with theme "X" gives
        ' "diskette_32_X". btnWizard_Click builds its pencil image name the same way.
        Me.PctBoxRecMessage.Image = CImage.GetResource("diskette_" & px & "_" & theme)
    End Sub

End Class
