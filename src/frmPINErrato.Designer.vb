<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPINErrato
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents picErrore As System.Windows.Forms.PictureBox
    Friend WithEvents lblRequest As System.Windows.Forms.Label
    Friend WithEvents lblTentativi As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picErrore = New System.Windows.Forms.PictureBox
        Me.lblRequest = New System.Windows.Forms.Label
        Me.lblTentativi = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'picErrore
        '
        Me.picErrore.Location = New System.Drawing.Point(12, 12)
        Me.picErrore.Name = "picErrore"
        Me.picErrore.Size = New System.Drawing.Size(32, 32)
        Me.picErrore.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'lblRequest
        '
        Me.lblRequest.Location = New System.Drawing.Point(54, 12)
        Me.lblRequest.Name = "lblRequest"
        Me.lblRequest.Size = New System.Drawing.Size(290, 32)
        '
        'lblTentativi
        '
        Me.lblTentativi.Location = New System.Drawing.Point(54, 48)
        Me.lblTentativi.Name = "lblTentativi"
        Me.lblTentativi.Size = New System.Drawing.Size(290, 44)
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(149, 98)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 24)
        Me.btnOk.TabIndex = 0
        '
        'frmPINErrato
        '
        Me.AcceptButton = Me.btnOk
        Me.ClientSize = New System.Drawing.Size(356, 134)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblTentativi)
        Me.Controls.Add(Me.lblRequest)
        Me.Controls.Add(Me.picErrore)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPINErrato"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
    End Sub
End Class
