<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBelleno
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

    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuVisualizza As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTreeView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuListView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTestiToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAiuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGuida As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNews As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuIntro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbDatabaseAccessi As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbIdentitaDigitale As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSeparatore As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbNuovo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbModifica As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSalva As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCancella As System.Windows.Forms.ToolStripButton
    Friend WithEvents scMain As System.Windows.Forms.SplitContainer
    Friend WithEvents tvAccessi As System.Windows.Forms.TreeView
    Friend WithEvents ilAlbero As System.Windows.Forms.ImageList
    Friend WithEvents lvTabelle As System.Windows.Forms.ListView
    Friend WithEvents ilTabelle As System.Windows.Forms.ImageList
    Friend WithEvents grpMacro As System.Windows.Forms.GroupBox
    Friend WithEvents lblNomeMacro As System.Windows.Forms.Label
    Friend WithEvents txtNomeMacro As System.Windows.Forms.TextBox
    Friend WithEvents lblNomeApp As System.Windows.Forms.Label
    Friend WithEvents txtNomeApp As System.Windows.Forms.TextBox
    Friend WithEvents lblIndInternet As System.Windows.Forms.Label
    Friend WithEvents txtIndInternet As System.Windows.Forms.TextBox
    Friend WithEvents lblDataReg As System.Windows.Forms.Label
    Friend WithEvents txtDataReg As System.Windows.Forms.TextBox
    Friend WithEvents lblOraReg As System.Windows.Forms.Label
    Friend WithEvents txtOraReg As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkVisualizzaPwd As System.Windows.Forms.CheckBox
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents txtNote As System.Windows.Forms.TextBox
    Friend WithEvents pnlIdentita As System.Windows.Forms.Panel
    Friend WithEvents lblVoci As System.Windows.Forms.Label
    Friend WithEvents lstVoci As System.Windows.Forms.ListBox
    Friend WithEvents lblCampi As System.Windows.Forms.Label
    Friend WithEvents pnlCampi As System.Windows.Forms.Panel

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuVisualizza = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolbar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTreeView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuListView = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTestiToolbar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAiuto = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGuida = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNews = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuIntro = New System.Windows.Forms.ToolStripMenuItem
        Me.tsMain = New System.Windows.Forms.ToolStrip
        Me.tsbDatabaseAccessi = New System.Windows.Forms.ToolStripButton
        Me.tsbIdentitaDigitale = New System.Windows.Forms.ToolStripButton
        Me.tsSeparatore = New System.Windows.Forms.ToolStripSeparator
        Me.tsbNuovo = New System.Windows.Forms.ToolStripButton
        Me.tsbModifica = New System.Windows.Forms.ToolStripButton
        Me.tsbSalva = New System.Windows.Forms.ToolStripButton
        Me.tsbCancella = New System.Windows.Forms.ToolStripButton
        Me.scMain = New System.Windows.Forms.SplitContainer
        Me.tvAccessi = New System.Windows.Forms.TreeView
        Me.ilAlbero = New System.Windows.Forms.ImageList(Me.components)
        Me.lvTabelle = New System.Windows.Forms.ListView
        Me.ilTabelle = New System.Windows.Forms.ImageList(Me.components)
        Me.grpMacro = New System.Windows.Forms.GroupBox
        Me.lblNomeMacro = New System.Windows.Forms.Label
        Me.txtNomeMacro = New System.Windows.Forms.TextBox
        Me.lblNomeApp = New System.Windows.Forms.Label
        Me.txtNomeApp = New System.Windows.Forms.TextBox
        Me.lblIndInternet = New System.Windows.Forms.Label
        Me.txtIndInternet = New System.Windows.Forms.TextBox
        Me.lblDataReg = New System.Windows.Forms.Label
        Me.txtDataReg = New System.Windows.Forms.TextBox
        Me.lblOraReg = New System.Windows.Forms.Label
        Me.txtOraReg = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.chkVisualizzaPwd = New System.Windows.Forms.CheckBox
        Me.lblNote = New System.Windows.Forms.Label
        Me.txtNote = New System.Windows.Forms.TextBox
        Me.pnlIdentita = New System.Windows.Forms.Panel
        Me.lblVoci = New System.Windows.Forms.Label
        Me.lstVoci = New System.Windows.Forms.ListBox
        Me.lblCampi = New System.Windows.Forms.Label
        Me.pnlCampi = New System.Windows.Forms.Panel
        Me.mnuMain.SuspendLayout()
        Me.tsMain.SuspendLayout()
        Me.scMain.Panel1.SuspendLayout()
        Me.scMain.Panel2.SuspendLayout()
        Me.scMain.SuspendLayout()
        Me.grpMacro.SuspendLayout()
        Me.pnlIdentita.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuVisualizza, Me.mnuAiuto})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(760, 24)
        Me.mnuMain.TabIndex = 0
        '
        'mnuVisualizza
        '
        Me.mnuVisualizza.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolbar, Me.mnuTreeView, Me.mnuListView})
        Me.mnuVisualizza.Name = "mnuVisualizza"
        Me.mnuVisualizza.Text = "mnuVisualizza"
        '
        'mnuToolbar
        '
        Me.mnuToolbar.Name = "mnuToolbar"
        Me.mnuToolbar.Text = "mnuToolbar"
        '
        'mnuTreeView
        '
        Me.mnuTreeView.Name = "mnuTreeView"
        Me.mnuTreeView.Text = "mnuTreeView"
        '
        'mnuListView
        '
        Me.mnuListView.Name = "mnuListView"
        Me.mnuListView.Text = "mnuListView"
        '
        'mnuTestiToolbar
        '
        Me.mnuTestiToolbar.Name = "mnuTestiToolbar"
        Me.mnuTestiToolbar.Text = "mnuTestiToolbar"
        '
        'mnuAiuto
        '
        Me.mnuAiuto.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGuida, Me.mnuNews, Me.mnuIntro})
        Me.mnuAiuto.Name = "mnuAiuto"
        Me.mnuAiuto.Text = "mnuAiuto"
        '
        'mnuGuida
        '
        Me.mnuGuida.Name = "mnuGuida"
        Me.mnuGuida.Text = "mnuGuida"
        '
        'mnuNews
        '
        Me.mnuNews.Name = "mnuNews"
        Me.mnuNews.Text = "mnuNews"
        '
        'mnuIntro
        '
        Me.mnuIntro.Name = "mnuIntro"
        Me.mnuIntro.Text = "mnuIntro"
        '
        'tsMain
        '
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbDatabaseAccessi, Me.tsbIdentitaDigitale, Me.tsSeparatore, Me.tsbNuovo, Me.tsbModifica, Me.tsbSalva, Me.tsbCancella})
        Me.tsMain.Location = New System.Drawing.Point(0, 24)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(760, 55)
        Me.tsMain.TabIndex = 1
        '
        'tsbDatabaseAccessi
        '
        Me.tsbDatabaseAccessi.Name = "tsbDatabaseAccessi"
        Me.tsbDatabaseAccessi.Text = "tsbDatabaseAccessi"
        Me.tsbDatabaseAccessi.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsbIdentitaDigitale
        '
        Me.tsbIdentitaDigitale.Name = "tsbIdentitaDigitale"
        Me.tsbIdentitaDigitale.Text = "tsbIdentitaDigitale"
        Me.tsbIdentitaDigitale.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsSeparatore
        '
        Me.tsSeparatore.Name = "tsSeparatore"
        '
        'tsbNuovo
        '
        Me.tsbNuovo.Name = "tsbNuovo"
        Me.tsbNuovo.Text = "tsbNuovo"
        Me.tsbNuovo.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsbModifica
        '
        Me.tsbModifica.Name = "tsbModifica"
        Me.tsbModifica.Text = "tsbModifica"
        Me.tsbModifica.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsbSalva
        '
        Me.tsbSalva.Name = "tsbSalva"
        Me.tsbSalva.Text = "tsbSalva"
        Me.tsbSalva.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'tsbCancella
        '
        Me.tsbCancella.Name = "tsbCancella"
        Me.tsbCancella.Text = "tsbCancella"
        Me.tsbCancella.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'scMain
        '
        Me.scMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scMain.Location = New System.Drawing.Point(0, 79)
        Me.scMain.Name = "scMain"
        '
        'scMain.Panel1
        '
        Me.scMain.Panel1.Controls.Add(Me.tvAccessi)
        Me.scMain.Panel1.Controls.Add(Me.lvTabelle)
        '
        'scMain.Panel2
        '
        Me.scMain.Panel2.Controls.Add(Me.grpMacro)
        Me.scMain.Panel2.Controls.Add(Me.pnlIdentita)
        Me.scMain.Size = New System.Drawing.Size(760, 441)
        Me.scMain.SplitterDistance = 279
        Me.scMain.TabIndex = 2
        '
        'tvAccessi
        '
        Me.tvAccessi.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvAccessi.HideSelection = False
        Me.tvAccessi.ImageList = Me.ilAlbero
        Me.tvAccessi.LabelEdit = True
        Me.tvAccessi.Location = New System.Drawing.Point(0, 0)
        Me.tvAccessi.Name = "tvAccessi"
        Me.tvAccessi.Size = New System.Drawing.Size(279, 441)
        Me.tvAccessi.TabIndex = 0
        '
        'ilAlbero
        '
        Me.ilAlbero.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilAlbero.ImageSize = New System.Drawing.Size(32, 32)
        '
        'lvTabelle
        '
        Me.lvTabelle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvTabelle.HideSelection = False
        Me.lvTabelle.LargeImageList = Me.ilTabelle
        Me.lvTabelle.SmallImageList = Me.ilTabelle
        Me.lvTabelle.Location = New System.Drawing.Point(0, 0)
        Me.lvTabelle.MultiSelect = False
        Me.lvTabelle.Name = "lvTabelle"
        Me.lvTabelle.Size = New System.Drawing.Size(279, 441)
        Me.lvTabelle.TabIndex = 1
        Me.lvTabelle.View = System.Windows.Forms.View.LargeIcon
        Me.lvTabelle.Visible = False
        '
        'ilTabelle
        '
        Me.ilTabelle.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilTabelle.ImageSize = New System.Drawing.Size(48, 48)
        '
        'grpMacro
        '
        Me.grpMacro.Controls.Add(Me.lblNomeMacro)
        Me.grpMacro.Controls.Add(Me.txtNomeMacro)
        Me.grpMacro.Controls.Add(Me.lblNomeApp)
        Me.grpMacro.Controls.Add(Me.txtNomeApp)
        Me.grpMacro.Controls.Add(Me.lblIndInternet)
        Me.grpMacro.Controls.Add(Me.txtIndInternet)
        Me.grpMacro.Controls.Add(Me.lblDataReg)
        Me.grpMacro.Controls.Add(Me.txtDataReg)
        Me.grpMacro.Controls.Add(Me.lblOraReg)
        Me.grpMacro.Controls.Add(Me.txtOraReg)
        Me.grpMacro.Controls.Add(Me.txtPassword)
        Me.grpMacro.Controls.Add(Me.chkVisualizzaPwd)
        Me.grpMacro.Controls.Add(Me.lblNote)
        Me.grpMacro.Controls.Add(Me.txtNote)
        Me.grpMacro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpMacro.Location = New System.Drawing.Point(0, 0)
        Me.grpMacro.Name = "grpMacro"
        Me.grpMacro.Size = New System.Drawing.Size(477, 441)
        Me.grpMacro.TabIndex = 0
        Me.grpMacro.TabStop = False
        Me.grpMacro.Text = "grpMacro"
        Me.grpMacro.Visible = False
        '
        'lblNomeMacro
        '
        Me.lblNomeMacro.Location = New System.Drawing.Point(12, 27)
        Me.lblNomeMacro.Name = "lblNomeMacro"
        Me.lblNomeMacro.Size = New System.Drawing.Size(170, 16)
        Me.lblNomeMacro.Text = "lblNomeMacro"
        '
        'txtNomeMacro
        '
        Me.txtNomeMacro.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNomeMacro.Location = New System.Drawing.Point(188, 24)
        Me.txtNomeMacro.Name = "txtNomeMacro"
        Me.txtNomeMacro.ReadOnly = True
        Me.txtNomeMacro.Size = New System.Drawing.Size(277, 20)
        Me.txtNomeMacro.TabIndex = 0
        '
        'lblNomeApp
        '
        Me.lblNomeApp.Location = New System.Drawing.Point(12, 55)
        Me.lblNomeApp.Name = "lblNomeApp"
        Me.lblNomeApp.Size = New System.Drawing.Size(170, 16)
        Me.lblNomeApp.Text = "lblNomeApp"
        '
        'txtNomeApp
        '
        Me.txtNomeApp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNomeApp.Location = New System.Drawing.Point(188, 52)
        Me.txtNomeApp.Name = "txtNomeApp"
        Me.txtNomeApp.ReadOnly = True
        Me.txtNomeApp.Size = New System.Drawing.Size(277, 20)
        Me.txtNomeApp.TabIndex = 1
        '
        'lblIndInternet
        '
        Me.lblIndInternet.Location = New System.Drawing.Point(12, 83)
        Me.lblIndInternet.Name = "lblIndInternet"
        Me.lblIndInternet.Size = New System.Drawing.Size(170, 16)
        Me.lblIndInternet.Text = "lblIndInternet"
        '
        'txtIndInternet
        '
        Me.txtIndInternet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIndInternet.Location = New System.Drawing.Point(188, 80)
        Me.txtIndInternet.Name = "txtIndInternet"
        Me.txtIndInternet.ReadOnly = True
        Me.txtIndInternet.Size = New System.Drawing.Size(277, 20)
        Me.txtIndInternet.TabIndex = 2
        '
        'lblDataReg
        '
        Me.lblDataReg.Location = New System.Drawing.Point(12, 111)
        Me.lblDataReg.Name = "lblDataReg"
        Me.lblDataReg.Size = New System.Drawing.Size(170, 16)
        Me.lblDataReg.Text = "lblDataReg"
        '
        'txtDataReg
        '
        Me.txtDataReg.Location = New System.Drawing.Point(188, 108)
        Me.txtDataReg.Name = "txtDataReg"
        Me.txtDataReg.ReadOnly = True
        Me.txtDataReg.Size = New System.Drawing.Size(120, 20)
        Me.txtDataReg.TabIndex = 3
        '
        'lblOraReg
        '
        Me.lblOraReg.Location = New System.Drawing.Point(12, 139)
        Me.lblOraReg.Name = "lblOraReg"
        Me.lblOraReg.Size = New System.Drawing.Size(170, 16)
        Me.lblOraReg.Text = "lblOraReg"
        '
        'txtOraReg
        '
        Me.txtOraReg.Location = New System.Drawing.Point(188, 136)
        Me.txtOraReg.Name = "txtOraReg"
        Me.txtOraReg.ReadOnly = True
        Me.txtOraReg.Size = New System.Drawing.Size(120, 20)
        Me.txtOraReg.TabIndex = 4
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(188, 164)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.ReadOnly = True
        Me.txtPassword.Size = New System.Drawing.Size(120, 20)
        Me.txtPassword.TabIndex = 5
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'chkVisualizzaPwd
        '
        Me.chkVisualizzaPwd.Location = New System.Drawing.Point(12, 164)
        Me.chkVisualizzaPwd.Name = "chkVisualizzaPwd"
        Me.chkVisualizzaPwd.Size = New System.Drawing.Size(170, 20)
        Me.chkVisualizzaPwd.TabIndex = 6
        Me.chkVisualizzaPwd.Text = "chkVisualizzaPwd"
        '
        'lblNote
        '
        Me.lblNote.Location = New System.Drawing.Point(12, 196)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(170, 16)
        Me.lblNote.Text = "lblNote"
        '
        'txtNote
        '
        Me.txtNote.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNote.Location = New System.Drawing.Point(12, 216)
        Me.txtNote.Multiline = True
        Me.txtNote.Name = "txtNote"
        Me.txtNote.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNote.Size = New System.Drawing.Size(453, 213)
        Me.txtNote.TabIndex = 7
        '
        'pnlIdentita
        '
        Me.pnlIdentita.Controls.Add(Me.pnlCampi)
        Me.pnlIdentita.Controls.Add(Me.lblCampi)
        Me.pnlIdentita.Controls.Add(Me.lstVoci)
        Me.pnlIdentita.Controls.Add(Me.lblVoci)
        Me.pnlIdentita.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlIdentita.Location = New System.Drawing.Point(0, 0)
        Me.pnlIdentita.Name = "pnlIdentita"
        Me.pnlIdentita.Size = New System.Drawing.Size(477, 441)
        Me.pnlIdentita.TabIndex = 1
        Me.pnlIdentita.Visible = False
        '
        'lblVoci
        '
        Me.lblVoci.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblVoci.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.lblVoci.Name = "lblVoci"
        Me.lblVoci.Padding = New System.Windows.Forms.Padding(4, 4, 0, 0)
        Me.lblVoci.Size = New System.Drawing.Size(477, 22)
        Me.lblVoci.Text = "lblVoci"
        '
        'lstVoci
        '
        Me.lstVoci.Dock = System.Windows.Forms.DockStyle.Top
        Me.lstVoci.IntegralHeight = False
        Me.lstVoci.Name = "lstVoci"
        Me.lstVoci.Size = New System.Drawing.Size(477, 110)
        Me.lstVoci.TabIndex = 0
        '
        'lblCampi
        '
        Me.lblCampi.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCampi.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.lblCampi.Name = "lblCampi"
        Me.lblCampi.Padding = New System.Windows.Forms.Padding(4, 6, 0, 0)
        Me.lblCampi.Size = New System.Drawing.Size(477, 24)
        Me.lblCampi.Text = "lblCampi"
        '
        'pnlCampi
        '
        Me.pnlCampi.AutoScroll = True
        Me.pnlCampi.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCampi.Name = "pnlCampi"
        Me.pnlCampi.TabIndex = 1
        '
        'frmBelleno
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(760, 520)
        Me.Controls.Add(Me.scMain)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.mnuMain)
        Me.MainMenuStrip = Me.mnuMain
        Me.MinimumSize = New System.Drawing.Size(600, 400)
        Me.Name = "frmBelleno"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmBelleno"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.scMain.Panel1.ResumeLayout(False)
        Me.scMain.Panel2.ResumeLayout(False)
        Me.scMain.ResumeLayout(False)
        Me.grpMacro.ResumeLayout(False)
        Me.grpMacro.PerformLayout()
        Me.pnlIdentita.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
