Partial Class frmErrorBackup
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lnkHTTPS As System.Windows.Forms.LinkLabel
    Friend WithEvents lblErrorTitle As System.Windows.Forms.Label
    Friend WithEvents lblErrorText As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nella finestra dell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblInfo = New System.Windows.Forms.Label
        Me.lblErrorTitle = New System.Windows.Forms.Label
        Me.lnkHTTPS = New System.Windows.Forms.LinkLabel
        Me.lblErrorText = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(9, 124)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(458, 16)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "lblInfo"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblErrorTitle
        '
        Me.lblErrorTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrorTitle.Location = New System.Drawing.Point(13, 12)
        Me.lblErrorTitle.Name = "lblErrorTitle"
        Me.lblErrorTitle.Size = New System.Drawing.Size(458, 20)
        Me.lblErrorTitle.TabIndex = 1
        Me.lblErrorTitle.Text = "lblErrorTitle"
        Me.lblErrorTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lnkHTTPS
        '
        Me.lnkHTTPS.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lnkHTTPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkHTTPS.Location = New System.Drawing.Point(9, 152)
        Me.lnkHTTPS.Name = "lnkHTTPS"
        Me.lnkHTTPS.Size = New System.Drawing.Size(620, 23)
        Me.lnkHTTPS.TabIndex = 2
        Me.lnkHTTPS.TabStop = True
        Me.lnkHTTPS.Text = "lnkHTTPS"
        Me.lnkHTTPS.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblErrorText
        '
        Me.lblErrorText.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrorText.Location = New System.Drawing.Point(13, 34)
        Me.lblErrorText.Name = "lblErrorText"
        Me.lblErrorText.Size = New System.Drawing.Size(612, 80)
        Me.lblErrorText.TabIndex = 3
        Me.lblErrorText.Text = "lblErrorText"
        Me.lblErrorText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmErrorBackup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(638, 188)
        Me.Controls.Add(Me.lblErrorText)
        Me.Controls.Add(Me.lnkHTTPS)
        Me.Controls.Add(Me.lblErrorTitle)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmErrorBackup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmErrorBackup"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
