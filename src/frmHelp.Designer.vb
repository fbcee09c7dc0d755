Option Strict On
Option Explicit On
Partial Class frmHelp
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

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
    Friend WithEvents cmdApriDEV As System.Windows.Forms.Button
    Friend WithEvents cmdApriCERT As System.Windows.Forms.Button
    Friend WithEvents cmdApriLOG As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CmdApriAssistenza As System.Windows.Forms.Button
    Friend WithEvents LblAssistenza As System.Windows.Forms.Label
    Friend WithEvents LblGestPeriferiche As System.Windows.Forms.Label
    Friend WithEvents LblCertificati As System.Windows.Forms.Label
    Friend WithEvents LblLofFile As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdApriDEV = New System.Windows.Forms.Button()
        Me.cmdApriCERT = New System.Windows.Forms.Button()
        Me.cmdApriLOG = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.CmdApriAssistenza = New System.Windows.Forms.Button()
        Me.LblAssistenza = New System.Windows.Forms.Label()
        Me.LblGestPeriferiche = New System.Windows.Forms.Label()
        Me.LblCertificati = New System.Windows.Forms.Label()
        Me.LblLofFile = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdApriDEV
        '
        Me.cmdApriDEV.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApriDEV.Location = New System.Drawing.Point(120, 102)
        Me.cmdApriDEV.Name = "cmdApriDEV"
        Me.cmdApriDEV.Size = New System.Drawing.Size(72, 72)
        Me.cmdApriDEV.TabIndex = 0
        '
        'cmdApriCERT
        '
        Me.cmdApriCERT.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApriCERT.Location = New System.Drawing.Point(232, 102)
        Me.cmdApriCERT.Name = "cmdApriCERT"
        Me.cmdApriCERT.Size = New System.Drawing.Size(72, 72)
        Me.cmdApriCERT.TabIndex = 0
        '
        'cmdApriLOG
        '
        Me.cmdApriLOG.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApriLOG.Location = New System.Drawing.Point(342, 102)
        Me.cmdApriLOG.Name = "cmdApriLOG"
        Me.cmdApriLOG.Size = New System.Drawing.Size(72, 72)
        Me.cmdApriLOG.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(66, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(301, 69)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'CmdApriAssistenza
        '
        Me.CmdApriAssistenza.BackColor = System.Drawing.SystemColors.Control
        Me.CmdApriAssistenza.Location = New System.Drawing.Point(12, 102)
        Me.CmdApriAssistenza.Name = "CmdApriAssistenza"
        Me.CmdApriAssistenza.Size = New System.Drawing.Size(72, 72)
        Me.CmdApriAssistenza.TabIndex = 2
        '
        'LblAssistenza
        '
        Me.LblAssistenza.Location = New System.Drawing.Point(3, 180)
        Me.LblAssistenza.Name = "LblAssistenza"
        Me.LblAssistenza.Size = New System.Drawing.Size(90, 36)
        Me.LblAssistenza.TabIndex = 3
        Me.LblAssistenza.Text = "Richiedi assistenza"
        Me.LblAssistenza.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LblGestPeriferiche
        '
        Me.LblGestPeriferiche.Location = New System.Drawing.Point(108, 180)
        Me.LblGestPeriferiche.Name = "LblGestPeriferiche"
        Me.LblGestPeriferiche.Size = New System.Drawing.Size(96, 36)
        Me.LblGestPeriferiche.TabIndex = 4
        Me.LblGestPeriferiche.Text = "Gestione periferiche"
        Me.LblGestPeriferiche.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LblCertificati
        '
        Me.LblCertificati.Location = New System.Drawing.Point(220, 180)
        Me.LblCertificati.Name = "LblCertificati"
        Me.LblCertificati.Size = New System.Drawing.Size(96, 36)
        Me.LblCertificati.TabIndex = 5
        Me.LblCertificati.Text = "Certificati digitali"
        Me.LblCertificati.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LblLofFile
        '
        Me.LblLofFile.Location = New System.Drawing.Point(330, 180)
        Me.LblLofFile.Name = "LblLofFile"
        Me.LblLofFile.Size = New System.Drawing.Size(96, 36)
        Me.LblLofFile.TabIndex = 6
        Me.LblLofFile.Text = "File di log"
        Me.LblLofFile.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmHelp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(428, 228)
        Me.Controls.Add(Me.LblLofFile)
        Me.Controls.Add(Me.LblCertificati)
        Me.Controls.Add(Me.LblGestPeriferiche)
        Me.Controls.Add(Me.LblAssistenza)
        Me.Controls.Add(Me.CmdApriAssistenza)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.cmdApriDEV)
        Me.Controls.Add(Me.cmdApriCERT)
        Me.Controls.Add(Me.cmdApriLOG)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHelp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
