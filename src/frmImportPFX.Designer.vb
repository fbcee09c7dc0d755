Option Strict On
Option Explicit On
Partial Class frmImportPFX
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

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
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnChoice As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmImportPFX))
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.btnChoice = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(334, 48)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "lblDescription"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(23, 64)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(288, 20)
        Me.txtFile.TabIndex = 2
        Me.txtFile.Text = "txtFile"
        '
        'btnChoice
        '
        Me.btnChoice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChoice.Location = New System.Drawing.Point(35, 112)
        Me.btnChoice.Name = "btnChoice"
        Me.btnChoice.Size = New System.Drawing.Size(112, 23)
        Me.btnChoice.TabIndex = 0
        Me.btnChoice.Text = "btnChoice"
        '
        'btnImport
        '
        Me.btnImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnImport.Location = New System.Drawing.Point(225, 112)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.TabIndex = 1
        Me.btnImport.Text = "btnImport"
        '
        'frmImportPFX
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(334, 158)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnChoice)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.lblDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportPFX"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmImportPFX"
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
