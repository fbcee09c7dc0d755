<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSeriali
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

    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtListaSeriali As System.Windows.Forms.TextBox
    Friend WithEvents lblSupport As System.Windows.Forms.Label
    Friend WithEvents lnkSupport As System.Windows.Forms.LinkLabel
    Friend WithEvents bntCancel As System.Windows.Forms.Button
    Friend WithEvents lblSpieg As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDescription = New System.Windows.Forms.Label
        Me.txtListaSeriali = New System.Windows.Forms.TextBox
        Me.lblSupport = New System.Windows.Forms.Label
        Me.lnkSupport = New System.Windows.Forms.LinkLabel
        Me.btnOk = New System.Windows.Forms.Button
        Me.bntCancel = New System.Windows.Forms.Button
        Me.lblSpieg = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(352, 48)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "lblDescription"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtListaSeriali
        '
        Me.txtListaSeriali.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtListaSeriali.Location = New System.Drawing.Point(0, 48)
        Me.txtListaSeriali.Multiline = True
        Me.txtListaSeriali.Name = "txtListaSeriali"
        Me.txtListaSeriali.ReadOnly = True
        Me.txtListaSeriali.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.txtListaSeriali.Size = New System.Drawing.Size(352, 144)
        Me.txtListaSeriali.TabIndex = 1
        Me.txtListaSeriali.Text = "txtListaSeriali"
        '
        'lblSupport
        '
        Me.lblSupport.Location = New System.Drawing.Point(0, 203)
        Me.lblSupport.Name = "lblSupport"
        Me.lblSupport.Size = New System.Drawing.Size(200, 40)
        Me.lblSupport.TabIndex = 2
        Me.lblSupport.Text = "lblSupport"
        Me.lblSupport.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lnkSupport
        '
        Me.lnkSupport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lnkSupport.Location = New System.Drawing.Point(200, 203)
        Me.lnkSupport.Name = "lnkSupport"
        Me.lnkSupport.Size = New System.Drawing.Size(152, 40)
        Me.lnkSupport.TabIndex = 3
        Me.lnkSupport.TabStop = True
        Me.lnkSupport.Text = "lnkSupport"
        Me.lnkSupport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOk
        '
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(232, 272)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK"
        '
        'bntCancel
        '
        Me.bntCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bntCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bntCancel.Location = New System.Drawing.Point(32, 272)
        Me.bntCancel.Name = "bntCancel"
        Me.bntCancel.TabIndex = 5
        Me.bntCancel.Text = "btnCancel"
        '
        'lblSpieg
        '
        Me.lblSpieg.Location = New System.Drawing.Point(8, 200)
        Me.lblSpieg.Name = "lblSpieg"
        Me.lblSpieg.Size = New System.Drawing.Size(336, 64)
        Me.lblSpieg.TabIndex = 6
        Me.lblSpieg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmSeriali
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.bntCancel
        Me.ClientSize = New System.Drawing.Size(352, 302)
        Me.Controls.Add(Me.lblSpieg)
        Me.Controls.Add(Me.bntCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lnkSupport)
        Me.Controls.Add(Me.lblSupport)
        Me.Controls.Add(Me.txtListaSeriali)
        Me.Controls.Add(Me.lblDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSeriali"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSeriali"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
