<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWarningRec
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtNomeMacro As System.Windows.Forms.TextBox
    Friend WithEvents btnFine As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnWizard As System.Windows.Forms.Button
    Friend WithEvents lblRecMessage As System.Windows.Forms.Label
    Friend WithEvents PctBoxRecMessage As System.Windows.Forms.PictureBox
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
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
        Me.btnFine.Font = New System.Drawing.Font("Verdana", 10.18868!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFine.Location = New System.Drawing.Point(192, 96)
        Me.btnFine.Name = "btnFine"
        Me.btnFine.Size = New System.Drawing.Size(88, 32)
        Me.btnFine.TabIndex = 0
        Me.btnFine.Text = "Fine"
        Me.btnFine.Visible = False
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAnnulla.Font = New System.Drawing.Font("Verdana", 10.18868!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAnnulla.Location = New System.Drawing.Point(17, 96)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(88, 32)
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
        Me.lblRecMessage.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecMessage.Location = New System.Drawing.Point(64, 8)
        Me.lblRecMessage.Name = "lblRecMessage"
        Me.lblRecMessage.Size = New System.Drawing.Size(216, 48)
        Me.lblRecMessage.TabIndex = 4
        Me.lblRecMessage.Text = "lblRecMessage"
        '
        'txtNomeMacro
        '
        Me.txtNomeMacro.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNomeMacro.Location = New System.Drawing.Point(8, 64)
        Me.txtNomeMacro.MaxLength = 30
        Me.txtNomeMacro.Name = "txtNomeMacro"
        Me.txtNomeMacro.Size = New System.Drawing.Size(272, 22)
        Me.txtNomeMacro.TabIndex = 1
        Me.txtNomeMacro.Text = ""
        Me.txtNomeMacro.Visible = False
        Me.txtNomeMacro.WordWrap = False
        '
        'btnWizard
        '
        Me.btnWizard.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnWizard.Font = New System.Drawing.Font("Verdana", 10.18868!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWizard.Location = New System.Drawing.Point(185, 96)
        Me.btnWizard.Name = "btnWizard"
        Me.btnWizard.Size = New System.Drawing.Size(88, 32)
        Me.btnWizard.TabIndex = 2
        Me.btnWizard.Text = "btnWizard"
        '
        'frmWarningRec
        '
        Me.AcceptButton = Me.btnFine
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(290, 136)
        Me.Controls.Add(Me.btnWizard)
        Me.Controls.Add(Me.txtNomeMacro)
        Me.Controls.Add(Me.lblRecMessage)
        Me.Controls.Add(Me.PctBoxRecMessage)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnFine)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWarningRec"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmWarningRec"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
