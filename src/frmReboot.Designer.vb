Partial Public Class frmReboot
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
    Friend WithEvents rbReboot As System.Windows.Forms.RadioButton
    Friend WithEvents rbNoReboot As System.Windows.Forms.RadioButton
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.rbReboot = New System.Windows.Forms.RadioButton
        Me.rbNoReboot = New System.Windows.Forms.RadioButton
        Me.lblText = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'rbReboot
        '
        Me.rbReboot.Checked = True
        Me.rbReboot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbReboot.Location = New System.Drawing.Point(16, 64)
        Me.rbReboot.Name = "rbReboot"
        Me.rbReboot.Size = New System.Drawing.Size(264, 24)
        Me.rbReboot.TabIndex = 0
        Me.rbReboot.TabStop = True
        Me.rbReboot.Text = "RadioButton1"
        '
        'rbNoReboot
        '
        Me.rbNoReboot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbNoReboot.Location = New System.Drawing.Point(16, 88)
        Me.rbNoReboot.Name = "rbNoReboot"
        Me.rbNoReboot.Size = New System.Drawing.Size(264, 24)
        Me.rbNoReboot.TabIndex = 1
        Me.rbNoReboot.Text = "RadioButton2"
        '
        'lblText
        '
        Me.lblText.Location = New System.Drawing.Point(16, 16)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(264, 40)
        Me.lblText.TabIndex = 2
        Me.lblText.Text = "Label1"
        '
        'btnOk
        '
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(109, 144)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "OK"
        '
        'frmReboot
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 182)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.rbNoReboot)
        Me.Controls.Add(Me.rbReboot)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReboot"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmReboot"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
