<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChoiceMethod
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
    Friend WithEvents btnServer As System.Windows.Forms.Button
    Friend WithEvents btnFolder As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblText = New System.Windows.Forms.Label
        Me.btnServer = New System.Windows.Forms.Button
        Me.btnFolder = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.Location = New System.Drawing.Point(12, 12)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(296, 32)
        Me.lblText.TabIndex = 2
        Me.lblText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnServer
        '
        Me.btnServer.Location = New System.Drawing.Point(24, 56)
        Me.btnServer.Name = "btnServer"
        Me.btnServer.Size = New System.Drawing.Size(130, 28)
        Me.btnServer.TabIndex = 0
        '
        'btnFolder
        '
        Me.btnFolder.Location = New System.Drawing.Point(166, 56)
        Me.btnFolder.Name = "btnFolder"
        Me.btnFolder.Size = New System.Drawing.Size(130, 28)
        Me.btnFolder.TabIndex = 1
        '
        'frmChoiceMethod
        '
        Me.ClientSize = New System.Drawing.Size(320, 100)
        Me.Controls.Add(Me.btnFolder)
        Me.Controls.Add(Me.btnServer)
        Me.Controls.Add(Me.lblText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChoiceMethod"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
    End Sub
End Class
