Partial Class frmProductKey
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtProductKey As System.Windows.Forms.TextBox
    Friend WithEvents btnProcedi As System.Windows.Forms.Button
    Friend WithEvents btnResend As System.Windows.Forms.Button
    Friend WithEvents lblEmailRif As System.Windows.Forms.Label
    Friend WithEvents lblCL As System.Windows.Forms.Label
    Friend WithEvents txtCodiceLicenza As System.Windows.Forms.TextBox
    Friend WithEvents txtEmailRif As System.Windows.Forms.TextBox
    Friend WithEvents lblInsPK As System.Windows.Forms.Label
    Friend WithEvents lblIntro As System.Windows.Forms.Label
    Friend WithEvents pnlNotRemember As System.Windows.Forms.Panel
    Friend WithEvents lblNotRemeber As System.Windows.Forms.Label
    Friend WithEvents lnkClick As System.Windows.Forms.LinkLabel
    Friend WithEvents btnDownloadCertificato As System.Windows.Forms.Button
    Friend WithEvents pnlRecuperaCredenziali As System.Windows.Forms.Panel
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblChangeEmail As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtProductKey = New System.Windows.Forms.TextBox
        Me.btnProcedi = New System.Windows.Forms.Button
        Me.btnResend = New System.Windows.Forms.Button
        Me.lblInsPK = New System.Windows.Forms.Label
        Me.lblEmailRif = New System.Windows.Forms.Label
        Me.lblCL = New System.Windows.Forms.Label
        Me.txtCodiceLicenza = New System.Windows.Forms.TextBox
        Me.txtEmailRif = New System.Windows.Forms.TextBox
        Me.lblIntro = New System.Windows.Forms.Label
        Me.pnlNotRemember = New System.Windows.Forms.Panel
        Me.lblNotRemeber = New System.Windows.Forms.Label
        Me.lnkClick = New System.Windows.Forms.LinkLabel
        Me.btnDownloadCertificato = New System.Windows.Forms.Button
        Me.pnlRecuperaCredenziali = New System.Windows.Forms.Panel
        Me.lblEmail = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.lblChangeEmail = New System.Windows.Forms.Label
        Me.btnReset = New System.Windows.Forms.Button
        Me.pnlNotRemember.SuspendLayout()
        Me.pnlRecuperaCredenziali.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtProductKey
        '
        Me.txtProductKey.Location = New System.Drawing.Point(224, 96)
        Me.txtProductKey.Name = "txtProductKey"
        Me.txtProductKey.Size = New System.Drawing.Size(176, 20)
        Me.txtProductKey.TabIndex = 0
        Me.txtProductKey.Text = ""
        '
        'btnProcedi
        '
        Me.btnProcedi.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnProcedi.Location = New System.Drawing.Point(280, 320)
        Me.btnProcedi.Name = "btnProcedi"
        Me.btnProcedi.Size = New System.Drawing.Size(128, 23)
        Me.btnProcedi.TabIndex = 1
        Me.btnProcedi.Text = "btnProcedi"
        '
        'btnResend
        '
        Me.btnResend.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnResend.Location = New System.Drawing.Point(8, 320)
        Me.btnResend.Name = "btnResend"
        Me.btnResend.Size = New System.Drawing.Size(128, 23)
        Me.btnResend.TabIndex = 2
        Me.btnResend.Text = "btnResend"
        '
        'lblInsPK
        '
        Me.lblInsPK.Location = New System.Drawing.Point(8, 96)
        Me.lblInsPK.Name = "lblInsPK"
        Me.lblInsPK.Size = New System.Drawing.Size(192, 23)
        Me.lblInsPK.TabIndex = 3
        Me.lblInsPK.Text = "lblInsPK"
        '
        'lblEmailRif
        '
        Me.lblEmailRif.Location = New System.Drawing.Point(8, 144)
        Me.lblEmailRif.Name = "lblEmailRif"
        Me.lblEmailRif.Size = New System.Drawing.Size(192, 23)
        Me.lblEmailRif.TabIndex = 9
        Me.lblEmailRif.Text = "[lblEmailRif]"
        '
        'lblCL
        '
        Me.lblCL.Location = New System.Drawing.Point(8, 120)
        Me.lblCL.Name = "lblCL"
        Me.lblCL.Size = New System.Drawing.Size(192, 23)
        Me.lblCL.TabIndex = 8
        Me.lblCL.Text = "[lblCodiceLic]"
        '
        'txtCodiceLicenza
        '
        Me.txtCodiceLicenza.Enabled = False
        Me.txtCodiceLicenza.Location = New System.Drawing.Point(224, 120)
        Me.txtCodiceLicenza.Name = "txtCodiceLicenza"
        Me.txtCodiceLicenza.Size = New System.Drawing.Size(176, 20)
        Me.txtCodiceLicenza.TabIndex = 6
        Me.txtCodiceLicenza.Text = ""
        '
        'txtEmailRif
        '
        Me.txtEmailRif.Enabled = False
        Me.txtEmailRif.Location = New System.Drawing.Point(224, 144)
        Me.txtEmailRif.Name = "txtEmailRif"
        Me.txtEmailRif.Size = New System.Drawing.Size(176, 20)
        Me.txtEmailRif.TabIndex = 7
        Me.txtEmailRif.Text = ""
        '
        'lblIntro
        '
        Me.lblIntro.Location = New System.Drawing.Point(8, 16)
        Me.lblIntro.Name = "lblIntro"
        Me.lblIntro.Size = New System.Drawing.Size(400, 64)
        Me.lblIntro.TabIndex = 10
        Me.lblIntro.Text = "lblIntro"
        '
        'pnlNotRemember
        '
        Me.pnlNotRemember.Controls.Add(Me.lblNotRemeber)
        Me.pnlNotRemember.Controls.Add(Me.lnkClick)
        Me.pnlNotRemember.Location = New System.Drawing.Point(-81, 184)
        Me.pnlNotRemember.Name = "pnlNotRemember"
        Me.pnlNotRemember.Size = New System.Drawing.Size(584, 48)
        Me.pnlNotRemember.TabIndex = 13
        '
        'lblNotRemeber
        '
        Me.lblNotRemeber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNotRemeber.Location = New System.Drawing.Point(88, 8)
        Me.lblNotRemeber.Name = "lblNotRemeber"
        Me.lblNotRemeber.Size = New System.Drawing.Size(192, 32)
        Me.lblNotRemeber.TabIndex = 6
        Me.lblNotRemeber.Text = "lblNotRemeber"
        '
        'lnkClick
        '
        Me.lnkClick.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lnkClick.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkClick.Location = New System.Drawing.Point(304, 9)
        Me.lnkClick.Name = "lnkClick"
        Me.lnkClick.TabIndex = 7
        Me.lnkClick.TabStop = True
        Me.lnkClick.Text = "lnkClick"
        Me.lnkClick.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnDownloadCertificato
        '
        Me.btnDownloadCertificato.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDownloadCertificato.Location = New System.Drawing.Point(280, 320)
        Me.btnDownloadCertificato.Name = "btnDownloadCertificato"
        Me.btnDownloadCertificato.Size = New System.Drawing.Size(128, 23)
        Me.btnDownloadCertificato.TabIndex = 14
        '
        'pnlRecuperaCredenziali
        '
        Me.pnlRecuperaCredenziali.Controls.Add(Me.lblEmail)
        Me.pnlRecuperaCredenziali.Controls.Add(Me.txtEmail)
        Me.pnlRecuperaCredenziali.Location = New System.Drawing.Point(0, 176)
        Me.pnlRecuperaCredenziali.Name = "pnlRecuperaCredenziali"
        Me.pnlRecuperaCredenziali.Size = New System.Drawing.Size(424, 56)
        Me.pnlRecuperaCredenziali.TabIndex = 15
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(8, 8)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(200, 40)
        Me.lblEmail.TabIndex = 1
        Me.lblEmail.Text = "Label1"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(224, 16)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(176, 20)
        Me.txtEmail.TabIndex = 0
        Me.txtEmail.Text = ""
        '
        'lblChangeEmail
        '
        Me.lblChangeEmail.Location = New System.Drawing.Point(8, 232)
        Me.lblChangeEmail.Name = "lblChangeEmail"
        Me.lblChangeEmail.Size = New System.Drawing.Size(264, 80)
        Me.lblChangeEmail.TabIndex = 16
        '
        'btnReset
        '
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnReset.Location = New System.Drawing.Point(280, 259)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(128, 23)
        Me.btnReset.TabIndex = 17
        Me.btnReset.Text = "btnReset"
        '
        'frmProductKey
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(422, 348)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.lblChangeEmail)
        Me.Controls.Add(Me.lblIntro)
        Me.Controls.Add(Me.lblEmailRif)
        Me.Controls.Add(Me.lblCL)
        Me.Controls.Add(Me.txtCodiceLicenza)
        Me.Controls.Add(Me.txtEmailRif)
        Me.Controls.Add(Me.txtProductKey)
        Me.Controls.Add(Me.lblInsPK)
        Me.Controls.Add(Me.btnResend)
        Me.Controls.Add(Me.btnProcedi)
        Me.Controls.Add(Me.btnDownloadCertificato)
        Me.Controls.Add(Me.pnlRecuperaCredenziali)
        Me.Controls.Add(Me.pnlNotRemember)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProductKey"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmProductKey"
        Me.pnlNotRemember.ResumeLayout(False)
        Me.pnlRecuperaCredenziali.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
