Partial Class frmMessageBox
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
    Friend WithEvents lblTesto As System.Windows.Forms.Label
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents PctBoxHelp As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMessageBox))
        Me.lblTesto = New System.Windows.Forms.Label
        Me.BtnOk = New System.Windows.Forms.Button
        Me.PctBoxHelp = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'lblTesto
        '
        Me.lblTesto.Location = New System.Drawing.Point(40, 8)
        Me.lblTesto.Name = "lblTesto"
        Me.lblTesto.Size = New System.Drawing.Size(392, 200)
        Me.lblTesto.TabIndex = 0
        Me.lblTesto.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(199, 216)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.TabIndex = 1
        '
        'PctBoxHelp
        '
        Me.PctBoxHelp.Image = CType(resources.GetObject("PctBoxHelp.Image"), System.Drawing.Image)
        Me.PctBoxHelp.Location = New System.Drawing.Point(8, 8)
        Me.PctBoxHelp.Name = "PctBoxHelp"
        Me.PctBoxHelp.Size = New System.Drawing.Size(24, 24)
        Me.PctBoxHelp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PctBoxHelp.TabIndex = 2
        Me.PctBoxHelp.TabStop = False
        '
        'frmMessageBox
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(438, 246)
        Me.ControlBox = False
        Me.Controls.Add(Me.PctBoxHelp)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.lblTesto)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmMessageBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ResumeLayout(False)

    End Sub

End Class
