<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTrial
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblBold As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblBold = New System.Windows.Forms.Label
        Me.lblBody1 = New System.Windows.Forms.Label
        Me.btnContinua = New System.Windows.Forms.Button
        Me.btnAttiva = New System.Windows.Forms.Button
        Me.btnAcquista = New System.Windows.Forms.Button
        Me.lnkLicenza = New System.Windows.Forms.LinkLabel
        Me.lblBody2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(16, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(312, 80)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'lblBold
        '
        Me.lblBold.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBold.Font = New System.Drawing.Font("Verdana", 10.18868!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBold.Location = New System.Drawing.Point(40, 96)
        Me.lblBold.Name = "lblBold"
        Me.lblBold.Size = New System.Drawing.Size(496, 24)
        Me.lblBold.TabIndex = 2
        Me.lblBold.Text = "lblBold"
        Me.lblBold.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBody1
        '
        Me.lblBody1.Font = New System.Drawing.Font("Verdana", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBody1.Location = New System.Drawing.Point(40, 140)
        Me.lblBody1.Name = "lblBody1"
        Me.lblBody1.Size = New System.Drawing.Size(496, 24)
        Me.lblBody1.TabIndex = 3
        Me.lblBody1.Text = "body1"
        '
        'btnContinua
        '
        Me.btnContinua.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnContinua.Location = New System.Drawing.Point(24, 272)
        Me.btnContinua.Name = "btnContinua"
        Me.btnContinua.Size = New System.Drawing.Size(144, 23)
        Me.btnContinua.TabIndex = 4
        Me.btnContinua.Text = "btnContinua"
        '
        'btnAttiva
        '
        Me.btnAttiva.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAttiva.Location = New System.Drawing.Point(216, 272)
        Me.btnAttiva.Name = "btnAttiva"
        Me.btnAttiva.Size = New System.Drawing.Size(144, 23)
        Me.btnAttiva.TabIndex = 5
        Me.btnAttiva.Text = "btnAttiva"
        '
        'btnAcquista
        '
        Me.btnAcquista.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAcquista.Location = New System.Drawing.Point(400, 272)
        Me.btnAcquista.Name = "btnAcquista"
        Me.btnAcquista.Size = New System.Drawing.Size(144, 23)
        Me.btnAcquista.TabIndex = 6
        Me.btnAcquista.Text = "btnAcquista"
        '
        'lnkLicenza
        '
        Me.lnkLicenza.Location = New System.Drawing.Point(24, 240)
        Me.lnkLicenza.Name = "lnkLicenza"
        Me.lnkLicenza.Size = New System.Drawing.Size(512, 23)
        Me.lnkLicenza.TabIndex = 8
        Me.lnkLicenza.TabStop = True
        Me.lnkLicenza.Text = "lnkLicenza"
        '
        'lblBody2
        '
        Me.lblBody2.Font = New System.Drawing.Font("Verdana", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBody2.Location = New System.Drawing.Point(40, 175)
        Me.lblBody2.Name = "lblBody2"
        Me.lblBody2.Size = New System.Drawing.Size(496, 49)
        Me.lblBody2.TabIndex = 9
        Me.lblBody2.Text = "body2"
        '
        'frmTrial
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(576, 302)
        Me.Controls.Add(Me.lblBody2)
        Me.Controls.Add(Me.lnkLicenza)
        Me.Controls.Add(Me.btnAcquista)
        Me.Controls.Add(Me.btnAttiva)
        Me.Controls.Add(Me.btnContinua)
        Me.Controls.Add(Me.lblBody1)
        Me.Controls.Add(Me.lblBold)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "frmTrial"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmTrial"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnContinua As System.Windows.Forms.Button
    Friend WithEvents btnAttiva As System.Windows.Forms.Button
    Friend WithEvents btnAcquista As System.Windows.Forms.Button
    Friend WithEvents lnkLicenza As System.Windows.Forms.LinkLabel
    Friend WithEvents lblBody1 As System.Windows.Forms.Label
    Friend WithEvents lblBody2 As System.Windows.Forms.Label
End Class
