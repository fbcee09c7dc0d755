<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents grpHotkeys As System.Windows.Forms.GroupBox
    Friend WithEvents cmbStopRec As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStartREC As System.Windows.Forms.ComboBox
    Friend WithEvents grpTimers As System.Windows.Forms.GroupBox
    Friend WithEvents lblProcess As System.Windows.Forms.Label
    Friend WithEvents lblTimerPin As System.Windows.Forms.Label
    Friend WithEvents btnPin As System.Windows.Forms.Button
    Friend WithEvents btnActiveMonitor As System.Windows.Forms.Button
    Friend WithEvents txtPin As System.Windows.Forms.TextBox
    Friend WithEvents txtAMTimeout As System.Windows.Forms.TextBox
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents grpSpeed As System.Windows.Forms.GroupBox
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents lblHotKeys As System.Windows.Forms.Label
    Friend WithEvents lblStartRec As System.Windows.Forms.Label
    Friend WithEvents lblStopRec As System.Windows.Forms.Label
    Friend WithEvents chkIEUrlExpire As System.Windows.Forms.CheckBox
    Friend WithEvents lblSlow As System.Windows.Forms.Label
    Friend WithEvents lblPlaybackSpeed As System.Windows.Forms.Label
    Friend WithEvents lblNormal As System.Windows.Forms.Label
    Friend WithEvents lblFast As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents cmbLanguages As System.Windows.Forms.ComboBox
    Friend WithEvents chkStartUpWindows As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox

    Friend WithEvents gbSaveOnWeb As System.Windows.Forms.GroupBox
    Friend WithEvents chkSaveOnWeb As System.Windows.Forms.CheckBox
    Friend WithEvents picHotKey As System.Windows.Forms.PictureBox
    Friend WithEvents picIEUrlExpire As System.Windows.Forms.PictureBox
    Friend WithEvents picTimerPin As System.Windows.Forms.PictureBox
    Friend WithEvents picProcess As System.Windows.Forms.PictureBox
    Friend WithEvents picSpeed As System.Windows.Forms.PictureBox
    Friend WithEvents picLanguages As System.Windows.Forms.PictureBox

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.grpHotkeys = New System.Windows.Forms.GroupBox
        Me.lblStopRec = New System.Windows.Forms.Label
        Me.lblStartRec = New System.Windows.Forms.Label
        Me.cmbStopRec = New System.Windows.Forms.ComboBox
        Me.cmbStartREC = New System.Windows.Forms.ComboBox
        Me.picHotKey = New System.Windows.Forms.PictureBox
        Me.lblHotKeys = New System.Windows.Forms.Label
        Me.grpTimers = New System.Windows.Forms.GroupBox
        Me.lblProcess = New System.Windows.Forms.Label
        Me.lblTimerPin = New System.Windows.Forms.Label
        Me.btnPin = New System.Windows.Forms.Button
        Me.btnActiveMonitor = New System.Windows.Forms.Button
        Me.picTimerPin = New System.Windows.Forms.PictureBox
        Me.txtPin = New System.Windows.Forms.TextBox
        Me.txtAMTimeout = New System.Windows.Forms.TextBox
        Me.picProcess = New System.Windows.Forms.PictureBox
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.picIEUrlExpire = New System.Windows.Forms.PictureBox
        Me.chkIEUrlExpire = New System.Windows.Forms.CheckBox
        Me.grpSpeed = New System.Windows.Forms.GroupBox
        Me.picSpeed = New System.Windows.Forms.PictureBox
        Me.lblNormal = New System.Windows.Forms.Label
        Me.lblFast = New System.Windows.Forms.Label
        Me.lblSlow = New System.Windows.Forms.Label
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.lblPlaybackSpeed = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.picLanguages = New System.Windows.Forms.PictureBox
        Me.cmbLanguages = New System.Windows.Forms.ComboBox
        Me.lblLanguage = New System.Windows.Forms.Label
        Me.chkStartUpWindows = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.gbSaveOnWeb = New System.Windows.Forms.GroupBox
        Me.chkSaveOnWeb = New System.Windows.Forms.CheckBox
        Me.grpHotkeys.SuspendLayout()
        Me.grpTimers.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.grpSpeed.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gbSaveOnWeb.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Enabled = False
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(369, 368)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(120, 32)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "btnClose"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAnnulla.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAnnulla.Location = New System.Drawing.Point(145, 368)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(120, 32)
        Me.btnAnnulla.TabIndex = 13
        Me.btnAnnulla.Text = "btnAnnulla"
        '
        'grpHotkeys
        '
        Me.grpHotkeys.Controls.Add(Me.lblStopRec)
        Me.grpHotkeys.Controls.Add(Me.lblStartRec)
        Me.grpHotkeys.Controls.Add(Me.cmbStopRec)
        Me.grpHotkeys.Controls.Add(Me.cmbStartREC)
        Me.grpHotkeys.Controls.Add(Me.picHotKey)
        Me.grpHotkeys.Controls.Add(Me.lblHotKeys)
        Me.grpHotkeys.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHotkeys.Location = New System.Drawing.Point(8, 8)
        Me.grpHotkeys.Name = "grpHotkeys"
        Me.grpHotkeys.Size = New System.Drawing.Size(304, 104)
        Me.grpHotkeys.TabIndex = 29
        Me.grpHotkeys.TabStop = False
        '
        'lblStopRec
        '
        Me.lblStopRec.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStopRec.Location = New System.Drawing.Point(56, 69)
        Me.lblStopRec.Name = "lblStopRec"
        Me.lblStopRec.Size = New System.Drawing.Size(80, 16)
        Me.lblStopRec.TabIndex = 34
        Me.lblStopRec.Text = "lblStopRec"
        '
        'lblStartRec
        '
        Me.lblStartRec.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartRec.Location = New System.Drawing.Point(56, 37)
        Me.lblStartRec.Name = "lblStartRec"
        Me.lblStartRec.Size = New System.Drawing.Size(80, 16)
        Me.lblStartRec.TabIndex = 33
        Me.lblStartRec.Text = "lblStartRec"
        '
        'cmbStopRec
        '
        Me.cmbStopRec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStopRec.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbStopRec.Items.AddRange(New Object() {"CTRL + SHIFT + DX", "CTRL + SHIFT + SX", "ALT + F5", "ALT + F6", "ALT + F7", "ALT + F8", "ALT + F9", "ALT + F10", "SHIFT + F8", "SHIFT + F9", "SHIFT + F10", "SHIFT + F11", "ALT + CTRL + F4", "ALT + CTRL + F5", "ALT + CTRL + F6", "ALT + CTRL + F7", "ALT + CTRL + F8", "ALT + CTRL + F9", "ALT + CTRL + F10", "ALT + CTRL + F11"})
        Me.cmbStopRec.Location = New System.Drawing.Point(144, 64)
        Me.cmbStopRec.Name = "cmbStopRec"
        Me.cmbStopRec.Size = New System.Drawing.Size(152, 21)
        Me.cmbStopRec.TabIndex = 32
        '
        'cmbStartREC
        '
        Me.cmbStartREC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStartREC.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbStartREC.Items.AddRange(New Object() {"CTRL + SHIFT + DX", "CTRL + SHIFT + SX", "ALT + F5", "ALT + F6", "ALT + F7", "ALT + F8", "ALT + F9", "ALT + F10", "SHIFT + F8", "SHIFT + F9", "SHIFT + F10", "SHIFT + F11", "ALT + CTRL + F4", "ALT + CTRL + F5", "ALT + CTRL + F6", "ALT + CTRL + F7", "ALT + CTRL + F8", "ALT + CTRL + F9", "ALT + CTRL + F10", "ALT + CTRL + F11"})
        Me.cmbStartREC.Location = New System.Drawing.Point(144, 32)
        Me.cmbStartREC.Name = "cmbStartREC"
        Me.cmbStartREC.Size = New System.Drawing.Size(152, 21)
        Me.cmbStartREC.TabIndex = 31
        '
        'picHotKey
        '
        Me.picHotKey.Location = New System.Drawing.Point(13, 43)
        Me.picHotKey.Name = "picHotKey"
        Me.picHotKey.Size = New System.Drawing.Size(32, 32)
        Me.picHotKey.TabIndex = 30
        Me.picHotKey.TabStop = False
        '
        'lblHotKeys
        '
        Me.lblHotKeys.Font = New System.Drawing.Font("Verdana", 8.150944!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHotKeys.Location = New System.Drawing.Point(8, 16)
        Me.lblHotKeys.Name = "lblHotKeys"
        Me.lblHotKeys.Size = New System.Drawing.Size(280, 16)
        Me.lblHotKeys.TabIndex = 29
        Me.lblHotKeys.Text = "lblHotKeys"
        '
        'grpTimers
        '
        Me.grpTimers.Controls.Add(Me.lblProcess)
        Me.grpTimers.Controls.Add(Me.lblTimerPin)
        Me.grpTimers.Controls.Add(Me.btnPin)
        Me.grpTimers.Controls.Add(Me.btnActiveMonitor)
        Me.grpTimers.Controls.Add(Me.picTimerPin)
        Me.grpTimers.Controls.Add(Me.txtPin)
        Me.grpTimers.Controls.Add(Me.txtAMTimeout)
        Me.grpTimers.Controls.Add(Me.picProcess)
        Me.grpTimers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpTimers.Location = New System.Drawing.Point(8, 120)
        Me.grpTimers.Name = "grpTimers"
        Me.grpTimers.Size = New System.Drawing.Size(304, 136)
        Me.grpTimers.TabIndex = 30
        Me.grpTimers.TabStop = False
        '
        'lblProcess
        '
        Me.lblProcess.Font = New System.Drawing.Font("Verdana", 8.150944!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProcess.Location = New System.Drawing.Point(8, 72)
        Me.lblProcess.Name = "lblProcess"
        Me.lblProcess.Size = New System.Drawing.Size(280, 16)
        Me.lblProcess.TabIndex = 19
        Me.lblProcess.Text = "lblProcess"
        '
        'lblTimerPin
        '
        Me.lblTimerPin.Font = New System.Drawing.Font("Verdana", 8.150944!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimerPin.Location = New System.Drawing.Point(8, 16)
        Me.lblTimerPin.Name = "lblTimerPin"
        Me.lblTimerPin.Size = New System.Drawing.Size(280, 16)
        Me.lblTimerPin.TabIndex = 18
        Me.lblTimerPin.Text = "lblTimerPin"
        '
        'btnPin
        '
        Me.btnPin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPin.Font = New System.Drawing.Font("Verdana", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPin.Location = New System.Drawing.Point(229, 40)
        Me.btnPin.Name = "btnPin"
        Me.btnPin.Size = New System.Drawing.Size(64, 24)
        Me.btnPin.TabIndex = 17
        Me.btnPin.Text = "btnPin"
        '
        'btnActiveMonitor
        '
        Me.btnActiveMonitor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnActiveMonitor.Font = New System.Drawing.Font("Verdana", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActiveMonitor.Location = New System.Drawing.Point(229, 96)
        Me.btnActiveMonitor.Name = "btnActiveMonitor"
        Me.btnActiveMonitor.Size = New System.Drawing.Size(64, 24)
        Me.btnActiveMonitor.TabIndex = 16
        Me.btnActiveMonitor.Text = "btnActiveMonitor"
        '
        'picTimerPin
        '
        Me.picTimerPin.Location = New System.Drawing.Point(8, 32)
        Me.picTimerPin.Name = "picTimerPin"
        Me.picTimerPin.Size = New System.Drawing.Size(32, 32)
        Me.picTimerPin.TabIndex = 15
        Me.picTimerPin.TabStop = False
        '
        'txtPin
        '
        Me.txtPin.Font = New System.Drawing.Font("Verdana", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPin.Location = New System.Drawing.Point(48, 40)
        Me.txtPin.MaxLength = 9
        Me.txtPin.Name = "txtPin"
        Me.txtPin.Size = New System.Drawing.Size(176, 21)
        Me.txtPin.TabIndex = 14
        Me.txtPin.Text = ""
        '
        'txtAMTimeout
        '
        Me.txtAMTimeout.Font = New System.Drawing.Font("Verdana", 8.150944!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAMTimeout.Location = New System.Drawing.Point(48, 96)
        Me.txtAMTimeout.MaxLength = 9
        Me.txtAMTimeout.Name = "txtAMTimeout"
        Me.txtAMTimeout.Size = New System.Drawing.Size(176, 21)
        Me.txtAMTimeout.TabIndex = 13
        Me.txtAMTimeout.Text = ""
        '
        'picProcess
        '
        Me.picProcess.Location = New System.Drawing.Point(8, 88)
        Me.picProcess.Name = "picProcess"
        Me.picProcess.Size = New System.Drawing.Size(32, 32)
        Me.picProcess.TabIndex = 12
        Me.picProcess.TabStop = False
        '
        'grpOptions
        '
        Me.grpOptions.Controls.Add(Me.picIEUrlExpire)
        Me.grpOptions.Controls.Add(Me.chkIEUrlExpire)
        Me.grpOptions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpOptions.Location = New System.Drawing.Point(320, 8)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(304, 72)
        Me.grpOptions.TabIndex = 31
        Me.grpOptions.TabStop = False
        '
        'picIEUrlExpire
        '
        Me.picIEUrlExpire.Location = New System.Drawing.Point(8, 22)
        Me.picIEUrlExpire.Name = "picIEUrlExpire"
        Me.picIEUrlExpire.Size = New System.Drawing.Size(32, 32)
        Me.picIEUrlExpire.TabIndex = 24
        Me.picIEUrlExpire.TabStop = False
        '
        'chkIEUrlExpire
        '
        Me.chkIEUrlExpire.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkIEUrlExpire.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIEUrlExpire.Location = New System.Drawing.Point(51, 26)
        Me.chkIEUrlExpire.Name = "chkIEUrlExpire"
        Me.chkIEUrlExpire.Size = New System.Drawing.Size(242, 27)
        Me.chkIEUrlExpire.TabIndex = 23
        Me.chkIEUrlExpire.Text = "chkIEUrlExpire"
        '
        'grpSpeed
        '
        Me.grpSpeed.Controls.Add(Me.picSpeed)
        Me.grpSpeed.Controls.Add(Me.lblNormal)
        Me.grpSpeed.Controls.Add(Me.lblFast)
        Me.grpSpeed.Controls.Add(Me.lblSlow)
        Me.grpSpeed.Controls.Add(Me.TrackBar1)
        Me.grpSpeed.Controls.Add(Me.lblPlaybackSpeed)
        Me.grpSpeed.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSpeed.Location = New System.Drawing.Point(320, 93)
        Me.grpSpeed.Name = "grpSpeed"
        Me.grpSpeed.Size = New System.Drawing.Size(304, 96)
        Me.grpSpeed.TabIndex = 32
        Me.grpSpeed.TabStop = False
        '
        'picSpeed
        '
        Me.picSpeed.Location = New System.Drawing.Point(24, 14)
        Me.picSpeed.Name = "picSpeed"
        Me.picSpeed.Size = New System.Drawing.Size(32, 32)
        Me.picSpeed.TabIndex = 26
        Me.picSpeed.TabStop = False
        '
        'lblNormal
        '
        Me.lblNormal.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNormal.ForeColor = System.Drawing.Color.Green
        Me.lblNormal.Location = New System.Drawing.Point(112, 56)
        Me.lblNormal.Name = "lblNormal"
        Me.lblNormal.Size = New System.Drawing.Size(96, 16)
        Me.lblNormal.TabIndex = 25
        Me.lblNormal.Text = "lblNormal"
        '
        'lblFast
        '
        Me.lblFast.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFast.ForeColor = System.Drawing.Color.Red
        Me.lblFast.Location = New System.Drawing.Point(216, 56)
        Me.lblFast.Name = "lblFast"
        Me.lblFast.Size = New System.Drawing.Size(72, 16)
        Me.lblFast.TabIndex = 24
        Me.lblFast.Text = "lblFast"
        '
        'lblSlow
        '
        Me.lblSlow.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSlow.Location = New System.Drawing.Point(24, 56)
        Me.lblSlow.Name = "lblSlow"
        Me.lblSlow.Size = New System.Drawing.Size(80, 16)
        Me.lblSlow.TabIndex = 23
        Me.lblSlow.Text = "lblSlow"
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(24, 38)
        Me.TrackBar1.Minimum = 8
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(256, 45)
        Me.TrackBar1.TabIndex = 22
        Me.TrackBar1.Value = 9
        '
        'lblPlaybackSpeed
        '
        Me.lblPlaybackSpeed.Font = New System.Drawing.Font("Verdana", 8.150944!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlaybackSpeed.Location = New System.Drawing.Point(96, 22)
        Me.lblPlaybackSpeed.Name = "lblPlaybackSpeed"
        Me.lblPlaybackSpeed.Size = New System.Drawing.Size(176, 16)
        Me.lblPlaybackSpeed.TabIndex = 21
        Me.lblPlaybackSpeed.Text = "lblPlaybackSpeed"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.picLanguages)
        Me.GroupBox1.Controls.Add(Me.cmbLanguages)
        Me.GroupBox1.Controls.Add(Me.lblLanguage)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(320, 200)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(304, 56)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        '
        'picLanguages
        '
        Me.picLanguages.Location = New System.Drawing.Point(16, 16)
        Me.picLanguages.Name = "picLanguages"
        Me.picLanguages.Size = New System.Drawing.Size(32, 32)
        Me.picLanguages.TabIndex = 33
        Me.picLanguages.TabStop = False
        '
        'cmbLanguages
        '
        Me.cmbLanguages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguages.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLanguages.Items.AddRange(New Object() {"CTRL + SHIFT + DX", "CTRL + SHIFT + SX", "ALT + F5", "ALT + F6", "ALT + F7", "ALT + F8", "ALT + F9", "ALT + F10", "SHIFT + F8", "SHIFT + F9", "SHIFT + F10", "SHIFT + F11", "ALT + CTRL + F4", "ALT + CTRL + F5", "ALT + CTRL + F6", "ALT + CTRL + F7", "ALT + CTRL + F8", "ALT + CTRL + F9", "ALT + CTRL + F10", "ALT + CTRL + F11"})
        Me.cmbLanguages.Location = New System.Drawing.Point(160, 24)
        Me.cmbLanguages.Name = "cmbLanguages"
        Me.cmbLanguages.Size = New System.Drawing.Size(136, 21)
        Me.cmbLanguages.TabIndex = 32
        '
        'lblLanguage
        '
        Me.lblLanguage.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanguage.Location = New System.Drawing.Point(64, 24)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(88, 16)
        Me.lblLanguage.TabIndex = 24
        Me.lblLanguage.Text = "lblLanguage"
        '
        'chkStartUpWindows
        '
        Me.chkStartUpWindows.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkStartUpWindows.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStartUpWindows.Location = New System.Drawing.Point(8, 16)
        Me.chkStartUpWindows.Name = "chkStartUpWindows"
        Me.chkStartUpWindows.Size = New System.Drawing.Size(488, 24)
        Me.chkStartUpWindows.TabIndex = 34
        Me.chkStartUpWindows.Text = "chkStartUpWindows"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkStartUpWindows)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(8, 264)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(616, 48)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        '
        'gbSaveOnWeb
        '
        Me.gbSaveOnWeb.Controls.Add(Me.chkSaveOnWeb)
        Me.gbSaveOnWeb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbSaveOnWeb.Location = New System.Drawing.Point(9, 312)
        Me.gbSaveOnWeb.Name = "gbSaveOnWeb"
        Me.gbSaveOnWeb.Size = New System.Drawing.Size(616, 48)
        Me.gbSaveOnWeb.TabIndex = 37
        Me.gbSaveOnWeb.TabStop = False
        '
        'chkSaveOnWeb
        '
        Me.chkSaveOnWeb.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSaveOnWeb.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaveOnWeb.Location = New System.Drawing.Point(8, 16)
        Me.chkSaveOnWeb.Name = "chkSaveOnWeb"
        Me.chkSaveOnWeb.Size = New System.Drawing.Size(488, 24)
        Me.chkSaveOnWeb.TabIndex = 34
        Me.chkSaveOnWeb.Text = "chkSaveOnWeb"
        '
        'frmSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(634, 416)
        Me.Controls.Add(Me.gbSaveOnWeb)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpSpeed)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.grpTimers)
        Me.Controls.Add(Me.grpHotkeys)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "frmSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSetup"
        Me.grpHotkeys.ResumeLayout(False)
        Me.grpTimers.ResumeLayout(False)
        Me.grpOptions.ResumeLayout(False)
        Me.grpSpeed.ResumeLayout(False)
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.gbSaveOnWeb.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
