Partial Public Class frmCryptFile
    Inherits System.Windows.Forms.Form

#Region " Dichiarazioni Windows Form Designer "
    Private components As System.ComponentModel.IContainer
    ' Form declarations 
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents btnChoiceFile As System.Windows.Forms.Button
    Friend WithEvents btnCrypt As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents cbDeleteFile As System.Windows.Forms.CheckBox

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.btnChoiceFile = New System.Windows.Forms.Button
        Me.btnCrypt = New System.Windows.Forms.Button
        Me.btnEnd = New System.Windows.Forms.Button
        Me.cbDeleteFile = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(19, 24)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.ReadOnly = True
        Me.txtFile.Size = New System.Drawing.Size(464, 20)
        Me.txtFile.TabIndex = 3
        Me.txtFile.Text = "txtFile"
        '
        'btnChoiceFile
        '
        Me.btnChoiceFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChoiceFile.Location = New System.Drawing.Point(55, 80)
        Me.btnChoiceFile.Name = "btnChoiceFile"
        Me.btnChoiceFile.Size = New System.Drawing.Size(120, 23)
        Me.btnChoiceFile.TabIndex = 0
        Me.btnChoiceFile.Text = "btnChoiceFile"
        '
        'btnCrypt
        '
        Me.btnCrypt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCrypt.Location = New System.Drawing.Point(191, 80)
        Me.btnCrypt.Name = "btnCrypt"
        Me.btnCrypt.Size = New System.Drawing.Size(168, 23)
        Me.btnCrypt.TabIndex = 1
        Me.btnCrypt.Text = "btnCrypt"
        '
        'btnEnd
        '
        Me.btnEnd.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnEnd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEnd.Location = New System.Drawing.Point(375, 80)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(72, 23)
        Me.btnEnd.TabIndex = 2
        Me.btnEnd.Text = "btnEnd"
        '
        'cbDeleteFile
        '
        Me.cbDeleteFile.Checked = True
        Me.cbDeleteFile.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbDeleteFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbDeleteFile.Location = New System.Drawing.Point(19, 48)
        Me.cbDeleteFile.Name = "cbDeleteFile"
        Me.cbDeleteFile.Size = New System.Drawing.Size(464, 24)
        Me.cbDeleteFile.TabIndex = 4
        Me.cbDeleteFile.Text = "cbDeleteFile"
        Me.cbDeleteFile.Visible = False
        '
        'frmCryptFile
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnEnd
        Me.ClientSize = New System.Drawing.Size(502, 118)
        Me.Controls.Add(Me.cbDeleteFile)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnCrypt)
        Me.Controls.Add(Me.btnChoiceFile)
        Me.Controls.Add(Me.txtFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCryptFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmCryptFile"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
