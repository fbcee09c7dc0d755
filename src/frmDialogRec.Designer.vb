Partial Class frmDialogRec
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents txtNomeMacro As System.Windows.Forms.TextBox
    Friend WithEvents btnFine As System.Windows.Forms.Button
    Friend WithEvents lblRecMessage As System.Windows.Forms.Label
    Friend WithEvents btnWizard As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents PctBoxRecMessage As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnFine = New System.Windows.Forms.Button
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.PctBoxRecMessage = New System.Windows.Forms.PictureBox
        Me.lblRecMessage = New System.Windows.Forms.Label
        Me.txtNomeMacro = New System.Windows.Forms.TextBox
        Me.btnWizard = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnFine
        '
        Me.btnFine.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFine.Font = New System.Drawing.Font("Verdana", 8.150944!)
        Me.btnFine.Location = New System.Drawing.Point(208, 80)
        Me.btnFine.Name = "btnFine"
        Me.btnFine.TabIndex = 0
        Me.btnFine.Text = "Fine"
        Me.btnFine.Visible = False
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAnnulla.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnAnnulla.Location = New System.Drawing.Point(40, 80)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.TabIndex = 3
        Me.btnAnnulla.Text = "btnAnnulla"
        '
        'PctBoxRecMessage
        '
        Me.PctBoxRecMessage.Location = New System.Drawing.Point(8, 8)
        Me.PctBoxRecMessage.Name = "PctBoxRecMessage"
        Me.PctBoxRecMessage.Size = New System.Drawing.Size(32, 32)
        Me.PctBoxRecMessage.TabIndex = 2
        Me.PctBoxRecMessage.TabStop = False
        '
        'lblRecMessage
        '
        Me.lblRecMessage.Font = New System.Drawing.Font("Verdana", 8.150944!)
        Me.lblRecMessage.Location = New System.Drawing.Point(48, 8)
        Me.lblRecMessage.Name = "lblRecMessage"
        Me.lblRecMessage.Size = New System.Drawing.Size(264, 32)
        Me.lblRecMessage.TabIndex = 4
        Me.lblRecMessage.Text = "lblRecMessage"
        '
        'txtNomeMacro
        '
        Me.txtNomeMacro.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNomeMacro.Location = New System.Drawing.Point(13, 48)
        Me.txtNomeMacro.MaxLength = 30
        Me.txtNomeMacro.Name = "txtNomeMacro"
        Me.txtNomeMacro.Size = New System.Drawing.Size(299, 22)
        Me.txtNomeMacro.TabIndex = 1
        Me.txtNomeMacro.Text = ""
        Me.txtNomeMacro.Visible = False
        Me.txtNomeMacro.WordWrap = False
        '
        'btnWizard
        '
        Me.btnWizard.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnWizard.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnWizard.Location = New System.Drawing.Point(208, 80)
        Me.btnWizard.Name = "btnWizard"
        Me.btnWizard.TabIndex = 2
        Me.btnWizard.Text = "btnWizard"
        '
        'frmDialogRec
        '
        Me.AcceptButton = Me.btnFine
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(318, 116)
        Me.Controls.Add(Me.btnWizard)
        Me.Controls.Add(Me.txtNomeMacro)
        Me.Controls.Add(Me.lblRecMessage)
        Me.Controls.Add(Me.PctBoxRecMessage)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnFine)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialogRec"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmDialogRec"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
