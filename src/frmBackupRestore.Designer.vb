<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBackupRestore
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents lblNumeroMacroLocali As System.Windows.Forms.Label
    Friend WithEvents lblNumeroMacroBackup As System.Windows.Forms.Label
    Friend WithEvents lblDataUltimoBackup As System.Windows.Forms.Label
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents pbBackupRestore As System.Windows.Forms.ProgressBar
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblText = New System.Windows.Forms.Label
        Me.lblNumeroMacroLocali = New System.Windows.Forms.Label
        Me.lblNumeroMacroBackup = New System.Windows.Forms.Label
        Me.lblDataUltimoBackup = New System.Windows.Forms.Label
        Me.picInfo = New System.Windows.Forms.PictureBox
        Me.lblInfo = New System.Windows.Forms.Label
        Me.pbBackupRestore = New System.Windows.Forms.ProgressBar
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnAnnulla = New System.Windows.Forms.Button
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.Location = New System.Drawing.Point(12, 12)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(376, 32)
        Me.lblText.TabIndex = 2
        '
        'lblNumeroMacroLocali
        '
        Me.lblNumeroMacroLocali.Location = New System.Drawing.Point(12, 52)
        Me.lblNumeroMacroLocali.Name = "lblNumeroMacroLocali"
        Me.lblNumeroMacroLocali.Size = New System.Drawing.Size(376, 18)
        Me.lblNumeroMacroLocali.TabIndex = 3
        '
        'lblNumeroMacroBackup
        '
        Me.lblNumeroMacroBackup.Location = New System.Drawing.Point(12, 72)
        Me.lblNumeroMacroBackup.Name = "lblNumeroMacroBackup"
        Me.lblNumeroMacroBackup.Size = New System.Drawing.Size(376, 18)
        Me.lblNumeroMacroBackup.TabIndex = 4
        '
        'lblDataUltimoBackup
        '
        Me.lblDataUltimoBackup.Location = New System.Drawing.Point(12, 92)
        Me.lblDataUltimoBackup.Name = "lblDataUltimoBackup"
        Me.lblDataUltimoBackup.Size = New System.Drawing.Size(376, 18)
        Me.lblDataUltimoBackup.TabIndex = 5
        '
        'picInfo
        '
        Me.picInfo.Location = New System.Drawing.Point(12, 118)
        Me.picInfo.Name = "picInfo"
        Me.picInfo.Size = New System.Drawing.Size(16, 16)
        Me.picInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picInfo.TabIndex = 6
        Me.picInfo.TabStop = False
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(34, 116)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(354, 44)
        Me.lblInfo.TabIndex = 7
        '
        'pbBackupRestore
        '
        Me.pbBackupRestore.Location = New System.Drawing.Point(12, 166)
        Me.pbBackupRestore.Name = "pbBackupRestore"
        Me.pbBackupRestore.Size = New System.Drawing.Size(376, 18)
        Me.pbBackupRestore.TabIndex = 8
        Me.pbBackupRestore.Visible = False
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(232, 194)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 24)
        Me.btnOk.TabIndex = 0
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Location = New System.Drawing.Point(313, 194)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(75, 24)
        Me.btnAnnulla.TabIndex = 1
        '
        'frmBackupRestore
        '
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(400, 230)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.pbBackupRestore)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.picInfo)
        Me.Controls.Add(Me.lblDataUltimoBackup)
        Me.Controls.Add(Me.lblNumeroMacroBackup)
        Me.Controls.Add(Me.lblNumeroMacroLocali)
        Me.Controls.Add(Me.lblText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBackupRestore"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
End Class
