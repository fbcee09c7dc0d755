Partial Class frmDate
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
    Friend WithEvents cbDay As System.Windows.Forms.ComboBox
    Friend WithEvents cbMese As System.Windows.Forms.ComboBox
    Friend WithEvents cbYear As System.Windows.Forms.ComboBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDate))
        Me.cbDay = New System.Windows.Forms.ComboBox
        Me.cbMese = New System.Windows.Forms.ComboBox
        Me.cbYear = New System.Windows.Forms.ComboBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cbDay
        '
        Me.cbDay.Location = New System.Drawing.Point(7, 40)
        Me.cbDay.Name = "cbDay"
        Me.cbDay.Size = New System.Drawing.Size(56, 21)
        Me.cbDay.TabIndex = 6
        Me.cbDay.Text = "cbDay"
        '
        'cbMese
        '
        Me.cbMese.Location = New System.Drawing.Point(63, 40)
        Me.cbMese.Name = "cbMese"
        Me.cbMese.Size = New System.Drawing.Size(88, 21)
        Me.cbMese.TabIndex = 7
        Me.cbMese.Text = "cbMese"
        '
        'cbYear
        '
        Me.cbYear.Location = New System.Drawing.Point(151, 40)
        Me.cbYear.Name = "cbYear"
        Me.cbYear.Size = New System.Drawing.Size(57, 21)
        Me.cbYear.TabIndex = 8
        Me.cbYear.Text = "cbYear"
        '
        'lblDescription
        '
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(214, 23)
        Me.lblDescription.TabIndex = 9
        Me.lblDescription.Text = "lblDescription"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnOk
        '
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(66, 80)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 10
        Me.btnOk.Text = "btnOk"
        '
        'frmDate
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(214, 116)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.cbDay)
        Me.Controls.Add(Me.cbMese)
        Me.Controls.Add(Me.cbYear)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmDate"
        Me.ResumeLayout(False)

    End Sub

End Class
