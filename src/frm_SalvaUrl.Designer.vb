<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_SalvaUrl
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


    Friend WithEvents txt_URL As System.Windows.Forms.TextBox
    Friend WithEvents lbl_URL As System.Windows.Forms.Label
    Friend WithEvents txt_MacroName As System.Windows.Forms.TextBox
    Friend WithEvents lbl_MacroName As System.Windows.Forms.Label
    Friend WithEvents chk_AutoSubmit As System.Windows.Forms.CheckBox
    Friend WithEvents btn_Salva As System.Windows.Forms.Button
    Friend WithEvents btn_Annulla As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txt_URL = New System.Windows.Forms.TextBox
        Me.lbl_URL = New System.Windows.Forms.Label
        Me.txt_MacroName = New System.Windows.Forms.TextBox
        Me.lbl_MacroName = New System.Windows.Forms.Label
        Me.chk_AutoSubmit = New System.Windows.Forms.CheckBox
        Me.btn_Salva = New System.Windows.Forms.Button
        Me.btn_Annulla = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txt_URL
        '
        Me.txt_URL.Location = New System.Drawing.Point(16, 40)
        Me.txt_URL.Name = "txt_URL"
        Me.txt_URL.Size = New System.Drawing.Size(264, 20)
        Me.txt_URL.TabIndex = 3
        Me.txt_URL.Text = ""
        '
        'lbl_URL
        '
        Me.lbl_URL.Location = New System.Drawing.Point(16, 16)
        Me.lbl_URL.Name = "lbl_URL"
        Me.lbl_URL.Size = New System.Drawing.Size(256, 23)
        Me.lbl_URL.TabIndex = 2
        Me.lbl_URL.Text = "lbl_URL"
        '
        'txt_MacroName
        '
        Me.txt_MacroName.Location = New System.Drawing.Point(16, 104)
        Me.txt_MacroName.Name = "txt_MacroName"
        Me.txt_MacroName.Size = New System.Drawing.Size(264, 20)
        Me.txt_MacroName.TabIndex = 5
        Me.txt_MacroName.Text = ""
        '
        'lbl_MacroName
        '
        Me.lbl_MacroName.Location = New System.Drawing.Point(16, 80)
        Me.lbl_MacroName.Name = "lbl_MacroName"
        Me.lbl_MacroName.Size = New System.Drawing.Size(256, 23)
        Me.lbl_MacroName.TabIndex = 4
        Me.lbl_MacroName.Text = "lbl_MacroName"
        '
        'chk_AutoSubmit
        '
        Me.chk_AutoSubmit.Location = New System.Drawing.Point(16, 136)
        Me.chk_AutoSubmit.Name = "chk_AutoSubmit"
        Me.chk_AutoSubmit.Size = New System.Drawing.Size(256, 24)
        Me.chk_AutoSubmit.TabIndex = 7
        Me.chk_AutoSubmit.Text = "txt_AutoSubmit"
        '
        'btn_Salva
        '
        Me.btn_Salva.Enabled = False
        Me.btn_Salva.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Salva.Location = New System.Drawing.Point(152, 168)
        Me.btn_Salva.Name = "btn_Salva"
        Me.btn_Salva.TabIndex = 8
        Me.btn_Salva.Text = "btn_Salva"
        '
        'btn_Annulla
        '
        Me.btn_Annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Annulla.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Annulla.Location = New System.Drawing.Point(64, 168)
        Me.btn_Annulla.Name = "btn_Annulla"
        Me.btn_Annulla.TabIndex = 9
        Me.btn_Annulla.Text = "btn_Annulla"
        '
        'frm_SalvaUrl
        '
        Me.AcceptButton = Me.btn_Salva
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btn_Annulla
        Me.ClientSize = New System.Drawing.Size(302, 198)
        Me.Controls.Add(Me.btn_Annulla)
        Me.Controls.Add(Me.btn_Salva)
        Me.Controls.Add(Me.chk_AutoSubmit)
        Me.Controls.Add(Me.txt_MacroName)
        Me.Controls.Add(Me.txt_URL)
        Me.Controls.Add(Me.lbl_MacroName)
        Me.Controls.Add(Me.lbl_URL)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_SalvaUrl"
        Me.Text = "frm_SalvaUrl"
        Me.ResumeLayout(False)

    End Sub
End Class
