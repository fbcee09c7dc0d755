<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangePin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblOldPin As System.Windows.Forms.Label
    Friend WithEvents txtOldPin As System.Windows.Forms.TextBox
    Friend WithEvents lblNewPin As System.Windows.Forms.Label
    Friend WithEvents txtNewPin As System.Windows.Forms.TextBox
    Friend WithEvents lblConfirm As System.Windows.Forms.Label
    Friend WithEvents txtConfirm As System.Windows.Forms.TextBox
    Friend WithEvents picForza As System.Windows.Forms.PictureBox
    Friend WithEvents lblForza As System.Windows.Forms.Label
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblOldPin = New System.Windows.Forms.Label
        Me.txtOldPin = New System.Windows.Forms.TextBox
        Me.lblNewPin = New System.Windows.Forms.Label
        Me.txtNewPin = New System.Windows.Forms.TextBox
        Me.lblConfirm = New System.Windows.Forms.Label
        Me.txtConfirm = New System.Windows.Forms.TextBox
        Me.picForza = New System.Windows.Forms.PictureBox
        Me.lblForza = New System.Windows.Forms.Label
        Me.lblWarning = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(320, 30)
        '
        'lblOldPin
        '
        Me.lblOldPin.Location = New System.Drawing.Point(12, 48)
        Me.lblOldPin.Name = "lblOldPin"
        Me.lblOldPin.Size = New System.Drawing.Size(150, 20)
        '
        'txtOldPin
        '
        Me.txtOldPin.Location = New System.Drawing.Point(170, 45)
        Me.txtOldPin.Name = "txtOldPin"
        Me.txtOldPin.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtOldPin.Size = New System.Drawing.Size(160, 20)
        Me.txtOldPin.TabIndex = 0
        '
        'lblNewPin
        '
        Me.lblNewPin.Location = New System.Drawing.Point(12, 78)
        Me.lblNewPin.Name = "lblNewPin"
        Me.lblNewPin.Size = New System.Drawing.Size(150, 20)
        '
        'txtNewPin
        '
        Me.txtNewPin.Location = New System.Drawing.Point(170, 75)
        Me.txtNewPin.Name = "txtNewPin"
        Me.txtNewPin.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPin.Size = New System.Drawing.Size(160, 20)
        Me.txtNewPin.TabIndex = 1
        '
        'lblConfirm
        '
        Me.lblConfirm.Location = New System.Drawing.Point(12, 108)
        Me.lblConfirm.Name = "lblConfirm"
        Me.lblConfirm.Size = New System.Drawing.Size(150, 20)
        '
        'txtConfirm
        '
        Me.txtConfirm.Location = New System.Drawing.Point(170, 105)
        Me.txtConfirm.Name = "txtConfirm"
        Me.txtConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirm.Size = New System.Drawing.Size(160, 20)
        Me.txtConfirm.TabIndex = 2
        '
        'picForza
        '
        Me.picForza.Location = New System.Drawing.Point(170, 133)
        Me.picForza.Name = "picForza"
        Me.picForza.Size = New System.Drawing.Size(100, 8)
        Me.picForza.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'lblForza
        '
        Me.lblForza.Location = New System.Drawing.Point(12, 128)
        Me.lblForza.Name = "lblForza"
        Me.lblForza.Size = New System.Drawing.Size(150, 20)
        '
        'lblWarning
        '
        Me.lblWarning.Location = New System.Drawing.Point(12, 155)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(320, 30)
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(174, 192)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 24)
        Me.btnOk.TabIndex = 3
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Location = New System.Drawing.Point(255, 192)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(75, 24)
        Me.btnAnnulla.TabIndex = 4
        '
        'frmChangePin
        '
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(344, 228)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.lblForza)
        Me.Controls.Add(Me.picForza)
        Me.Controls.Add(Me.txtConfirm)
        Me.Controls.Add(Me.lblConfirm)
        Me.Controls.Add(Me.txtNewPin)
        Me.Controls.Add(Me.lblNewPin)
        Me.Controls.Add(Me.txtOldPin)
        Me.Controls.Add(Me.lblOldPin)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangePin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
