Partial Class frmEditMacro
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

    Friend WithEvents lbl_MacroName As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtNomeMacro As System.Windows.Forms.TextBox
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents chkFill As System.Windows.Forms.CheckBox
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nella finestra dell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtNomeMacro = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.lbl_MacroName = New System.Windows.Forms.Label
        Me.chkFill = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'txtNomeMacro
        '
        Me.txtNomeMacro.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNomeMacro.Location = New System.Drawing.Point(15, 46)
        Me.txtNomeMacro.Name = "txtNomeMacro"
        Me.txtNomeMacro.Size = New System.Drawing.Size(239, 21)
        Me.txtNomeMacro.TabIndex = 1
        Me.txtNomeMacro.Text = ""
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(157, 109)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(93, 30)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "btnOk"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAnnulla.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAnnulla.Location = New System.Drawing.Point(15, 107)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(92, 31)
        Me.btnAnnulla.TabIndex = 3
        Me.btnAnnulla.Text = "btnAnnulla"
        '
        'lbl_MacroName
        '
        Me.lbl_MacroName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_MacroName.Location = New System.Drawing.Point(16, 10)
        Me.lbl_MacroName.Name = "lbl_MacroName"
        Me.lbl_MacroName.Size = New System.Drawing.Size(238, 27)
        Me.lbl_MacroName.TabIndex = 4
        Me.lbl_MacroName.Text = "lbl_MacroName"
        '
        'chkFill
        '
        Me.chkFill.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFill.Location = New System.Drawing.Point(46, 79)
        Me.chkFill.Name = "chkFill"
        Me.chkFill.Size = New System.Drawing.Size(168, 16)
        Me.chkFill.TabIndex = 5
        Me.chkFill.Text = "chkFill"
        '
        'frmEditMacro
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(263, 148)
        Me.Controls.Add(Me.chkFill)
        Me.Controls.Add(Me.lbl_MacroName)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtNomeMacro)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditMacro"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "txt_EditNomeMacro"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
