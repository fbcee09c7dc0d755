<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAttivazioneNew
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblCL As System.Windows.Forms.Label
    Friend WithEvents txtCodiceLicenza As System.Windows.Forms.TextBox
    Friend WithEvents lblEmailRif As System.Windows.Forms.Label
    Friend WithEvents txtEmailRif As System.Windows.Forms.TextBox
    Friend WithEvents lblNeedTime As System.Windows.Forms.Label
    Friend WithEvents lblNotRemember As System.Windows.Forms.Label
    Friend WithEvents lnkClick As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlRecuperaCredenziali As System.Windows.Forms.Panel
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents btnInvia As System.Windows.Forms.Button
    Friend WithEvents btnAttiva As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblCL = New System.Windows.Forms.Label
        Me.txtCodiceLicenza = New System.Windows.Forms.TextBox
        Me.lblEmailRif = New System.Windows.Forms.Label
        Me.txtEmailRif = New System.Windows.Forms.TextBox
        Me.lblNeedTime = New System.Windows.Forms.Label
        Me.lblNotRemember = New System.Windows.Forms.Label
        Me.lnkClick = New System.Windows.Forms.LinkLabel
        Me.pnlRecuperaCredenziali = New System.Windows.Forms.Panel
        Me.lblEmail = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.btnInvia = New System.Windows.Forms.Button
        Me.btnAttiva = New System.Windows.Forms.Button
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.pnlRecuperaCredenziali.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(12, 9)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(400, 60)
        '
        'lblCL
        '
        Me.lblCL.Location = New System.Drawing.Point(12, 78)
        Me.lblCL.Name = "lblCL"
        Me.lblCL.Size = New System.Drawing.Size(150, 20)
        '
        'txtCodiceLicenza
        '
        Me.txtCodiceLicenza.Location = New System.Drawing.Point(170, 75)
        Me.txtCodiceLicenza.Name = "txtCodiceLicenza"
        Me.txtCodiceLicenza.Size = New System.Drawing.Size(240, 20)
        Me.txtCodiceLicenza.TabIndex = 0
        '
        'lblEmailRif
        '
        Me.lblEmailRif.Location = New System.Drawing.Point(12, 108)
        Me.lblEmailRif.Name = "lblEmailRif"
        Me.lblEmailRif.Size = New System.Drawing.Size(150, 20)
        '
        'txtEmailRif
        '
        Me.txtEmailRif.Location = New System.Drawing.Point(170, 105)
        Me.txtEmailRif.Name = "txtEmailRif"
        Me.txtEmailRif.Size = New System.Drawing.Size(240, 20)
        Me.txtEmailRif.TabIndex = 1
        '
        'lblNeedTime
        '
        Me.lblNeedTime.Location = New System.Drawing.Point(12, 135)
        Me.lblNeedTime.Name = "lblNeedTime"
        Me.lblNeedTime.Size = New System.Drawing.Size(400, 34)
        '
        'lblNotRemember
        '
        Me.lblNotRemember.Location = New System.Drawing.Point(12, 175)
        Me.lblNotRemember.Name = "lblNotRemember"
        Me.lblNotRemember.Size = New System.Drawing.Size(250, 20)
        '
        'lnkClick
        '
        Me.lnkClick.Location = New System.Drawing.Point(270, 175)
        Me.lnkClick.Name = "lnkClick"
        Me.lnkClick.Size = New System.Drawing.Size(140, 20)
        Me.lnkClick.TabIndex = 4
        '
        'pnlRecuperaCredenziali
        '
        Me.pnlRecuperaCredenziali.Controls.Add(Me.btnInvia)
        Me.pnlRecuperaCredenziali.Controls.Add(Me.txtEmail)
        Me.pnlRecuperaCredenziali.Controls.Add(Me.lblEmail)
        Me.pnlRecuperaCredenziali.Location = New System.Drawing.Point(12, 198)
        Me.pnlRecuperaCredenziali.Name = "pnlRecuperaCredenziali"
        Me.pnlRecuperaCredenziali.Size = New System.Drawing.Size(400, 56)
        Me.pnlRecuperaCredenziali.Visible = False
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(0, 0)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(400, 20)
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(0, 26)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(300, 20)
        Me.txtEmail.TabIndex = 0
        '
        'btnInvia
        '
        Me.btnInvia.Location = New System.Drawing.Point(310, 24)
        Me.btnInvia.Name = "btnInvia"
        Me.btnInvia.Size = New System.Drawing.Size(88, 24)
        Me.btnInvia.TabIndex = 1
        '
        'btnAttiva
        '
        Me.btnAttiva.Location = New System.Drawing.Point(244, 262)
        Me.btnAttiva.Name = "btnAttiva"
        Me.btnAttiva.Size = New System.Drawing.Size(80, 24)
        Me.btnAttiva.TabIndex = 2
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Location = New System.Drawing.Point(330, 262)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(80, 24)
        Me.btnAnnulla.TabIndex = 3
        '
        'frmAttivazioneNew
        '
        Me.AcceptButton = Me.btnAttiva
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(424, 298)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAttiva)
        Me.Controls.Add(Me.pnlRecuperaCredenziali)
        Me.Controls.Add(Me.lnkClick)
        Me.Controls.Add(Me.lblNotRemember)
        Me.Controls.Add(Me.lblNeedTime)
        Me.Controls.Add(Me.txtEmailRif)
        Me.Controls.Add(Me.lblEmailRif)
        Me.Controls.Add(Me.txtCodiceLicenza)
        Me.Controls.Add(Me.lblCL)
        Me.Controls.Add(Me.lblDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAttivazioneNew"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.pnlRecuperaCredenziali.ResumeLayout(False)
        Me.pnlRecuperaCredenziali.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
