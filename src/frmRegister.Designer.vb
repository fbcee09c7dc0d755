Partial Class frmRegister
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents txtEmailRif As System.Windows.Forms.TextBox
    Friend WithEvents txtCodiceLicenza As System.Windows.Forms.TextBox
    Friend WithEvents txtNome As System.Windows.Forms.TextBox
    Friend WithEvents txtCognome As System.Windows.Forms.TextBox
    Friend WithEvents lblCL As System.Windows.Forms.Label
    Friend WithEvents lblEmailRif As System.Windows.Forms.Label
    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents lblCognome As System.Windows.Forms.Label
    Friend WithEvents btnAttiva As System.Windows.Forms.Button
    Friend WithEvents lblIntro As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtEmailRif = New System.Windows.Forms.TextBox
        Me.txtCodiceLicenza = New System.Windows.Forms.TextBox
        Me.txtNome = New System.Windows.Forms.TextBox
        Me.txtCognome = New System.Windows.Forms.TextBox
        Me.lblCL = New System.Windows.Forms.Label
        Me.lblEmailRif = New System.Windows.Forms.Label
        Me.lblNome = New System.Windows.Forms.Label
        Me.lblCognome = New System.Windows.Forms.Label
        Me.btnAttiva = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblIntro = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtEmailRif
        '
        Me.txtEmailRif.Location = New System.Drawing.Point(135, 86)
        Me.txtEmailRif.Name = "txtEmailRif"
        Me.txtEmailRif.Size = New System.Drawing.Size(176, 20)
        Me.txtEmailRif.TabIndex = 1
        Me.txtEmailRif.Text = ""
        '
        'txtCodiceLicenza
        '
        Me.txtCodiceLicenza.Location = New System.Drawing.Point(135, 54)
        Me.txtCodiceLicenza.Name = "txtCodiceLicenza"
        Me.txtCodiceLicenza.Size = New System.Drawing.Size(176, 20)
        Me.txtCodiceLicenza.TabIndex = 0
        Me.txtCodiceLicenza.Text = ""
        '
        'txtNome
        '
        Me.txtNome.Location = New System.Drawing.Point(135, 118)
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Size = New System.Drawing.Size(176, 20)
        Me.txtNome.TabIndex = 2
        Me.txtNome.Text = ""
        '
        'txtCognome
        '
        Me.txtCognome.Location = New System.Drawing.Point(135, 150)
        Me.txtCognome.Name = "txtCognome"
        Me.txtCognome.Size = New System.Drawing.Size(176, 20)
        Me.txtCognome.TabIndex = 3
        Me.txtCognome.Text = ""
        '
        'lblCL
        '
        Me.lblCL.Location = New System.Drawing.Point(15, 54)
        Me.lblCL.Name = "lblCL"
        Me.lblCL.TabIndex = 6
        Me.lblCL.Text = "[lblCodiceLic]"
        '
        'lblEmailRif
        '
        Me.lblEmailRif.Location = New System.Drawing.Point(15, 86)
        Me.lblEmailRif.Name = "lblEmailRif"
        Me.lblEmailRif.TabIndex = 7
        Me.lblEmailRif.Text = "[lblEmailRif]"
        '
        'lblNome
        '
        Me.lblNome.Location = New System.Drawing.Point(15, 118)
        Me.lblNome.Name = "lblNome"
        Me.lblNome.TabIndex = 8
        Me.lblNome.Text = "[lblNome]"
        '
        'lblCognome
        '
        Me.lblCognome.Location = New System.Drawing.Point(15, 150)
        Me.lblCognome.Name = "lblCognome"
        Me.lblCognome.TabIndex = 9
        Me.lblCognome.Text = "[lblCognome]"
        '
        'btnAttiva
        '
        Me.btnAttiva.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAttiva.Location = New System.Drawing.Point(187, 183)
        Me.btnAttiva.Name = "btnAttiva"
        Me.btnAttiva.Size = New System.Drawing.Size(104, 33)
        Me.btnAttiva.TabIndex = 4
        Me.btnAttiva.Text = "btnAttiva"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(35, 183)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(104, 33)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "btncancel"
        '
        'lblIntro
        '
        Me.lblIntro.Location = New System.Drawing.Point(15, 6)
        Me.lblIntro.Name = "lblIntro"
        Me.lblIntro.Size = New System.Drawing.Size(296, 40)
        Me.lblIntro.TabIndex = 10
        Me.lblIntro.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmRegister
        '
        Me.AcceptButton = Me.btnAttiva
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(326, 230)
        Me.Controls.Add(Me.lblIntro)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAttiva)
        Me.Controls.Add(Me.lblCognome)
        Me.Controls.Add(Me.lblNome)
        Me.Controls.Add(Me.lblEmailRif)
        Me.Controls.Add(Me.lblCL)
        Me.Controls.Add(Me.txtCognome)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.txtCodiceLicenza)
        Me.Controls.Add(Me.txtEmailRif)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRegister"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmRegister"
        Me.ResumeLayout(False)

    End Sub

End Class
