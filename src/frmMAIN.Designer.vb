Imports System
Imports Microsoft.VisualBasic
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Data.SqlClient

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.msMenu = New System.Windows.Forms.MenuStrip()
        Me.miFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.msSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiPrintSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.msSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiRestore = New System.Windows.Forms.ToolStripMenuItem()
        Me.msSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.miView = New System.Windows.Forms.ToolStripMenuItem()
        Me.miHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tscbSelectView = New System.Windows.Forms.ToolStripComboBox()
        Me.ssStatus = New System.Windows.Forms.StatusStrip()
        Me.tsProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.tsStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlIndivisual = New System.Windows.Forms.Panel()
        Me.scIndivisualView1 = New System.Windows.Forms.SplitContainer()
        Me.dgvIndivisual = New BESTTIME_MASTER_for_TRACK.DataGridViewEX()
        Me.dgvIndivisualLap = New BESTTIME_MASTER_for_TRACK.DataGridViewEX()
        Me.pnlIndivisualDetail = New System.Windows.Forms.Panel()
        Me.txtIndivisualDetail4 = New System.Windows.Forms.TextBox()
        Me.lblIndivisualDetail4 = New System.Windows.Forms.Label()
        Me.txtIndivisualDetail3 = New System.Windows.Forms.TextBox()
        Me.lblIndivisualDetail3 = New System.Windows.Forms.Label()
        Me.txtIndivisualDetail2 = New System.Windows.Forms.TextBox()
        Me.lblIndivisualDetail2 = New System.Windows.Forms.Label()
        Me.txtIndivisualDetail1 = New System.Windows.Forms.TextBox()
        Me.lblIndivisualDetail1 = New System.Windows.Forms.Label()
        Me.pnlIndivisualView = New System.Windows.Forms.Panel()
        Me.dtpIndivisualScope2 = New System.Windows.Forms.DateTimePicker()
        Me.dtpIndivisualScope1 = New System.Windows.Forms.DateTimePicker()
        Me.lblIndivisualScope2 = New System.Windows.Forms.Label()
        Me.lblIndivisualScope1 = New System.Windows.Forms.Label()
        Me.lbIndivisualName = New System.Windows.Forms.ListBox()
        Me.cmsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsHideColumn = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.cmsClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsRowDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsDataMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblIndivisualName = New System.Windows.Forms.Label()
        Me.cbIndivisualSex = New System.Windows.Forms.ComboBox()
        Me.lblIndivisualSex = New System.Windows.Forms.Label()
        Me.cbIndivisualGroup = New System.Windows.Forms.ComboBox()
        Me.lblIndivisualGroup = New System.Windows.Forms.Label()
        Me.pnlRace = New System.Windows.Forms.Panel()
        Me.scRaceView1 = New System.Windows.Forms.SplitContainer()
        Me.dgvRace = New BESTTIME_MASTER_for_TRACK.DataGridViewEX()
        Me.dgvRaceLap = New BESTTIME_MASTER_for_TRACK.DataGridViewEX()
        Me.pnlRaceDetail = New System.Windows.Forms.Panel()
        Me.txtRaceDetail3 = New System.Windows.Forms.TextBox()
        Me.lblRaceDetail3 = New System.Windows.Forms.Label()
        Me.txtRaceDetail2 = New System.Windows.Forms.TextBox()
        Me.lblRaceDetail2 = New System.Windows.Forms.Label()
        Me.txtRaceDetail1 = New System.Windows.Forms.TextBox()
        Me.lblRaceDetail1 = New System.Windows.Forms.Label()
        Me.pnlRaceView = New System.Windows.Forms.Panel()
        Me.dtpRaceScope2 = New System.Windows.Forms.DateTimePicker()
        Me.dtpRaceScope1 = New System.Windows.Forms.DateTimePicker()
        Me.RaceScope2 = New System.Windows.Forms.Label()
        Me.lblRaceScope1 = New System.Windows.Forms.Label()
        Me.lbRaceName = New System.Windows.Forms.ListBox()
        Me.cbRaceSex = New System.Windows.Forms.ComboBox()
        Me.lblRaceSex = New System.Windows.Forms.Label()
        Me.lblRaceName = New System.Windows.Forms.Label()
        Me.pnlBesttime = New System.Windows.Forms.Panel()
        Me.scBesttimeView1 = New System.Windows.Forms.SplitContainer()
        Me.dgvBesttime = New BESTTIME_MASTER_for_TRACK.DataGridViewEX()
        Me.dgvBesttimeLap = New BESTTIME_MASTER_for_TRACK.DataGridViewEX()
        Me.pnlBesttimeView = New System.Windows.Forms.Panel()
        Me.dtpBesttimeScope2 = New System.Windows.Forms.DateTimePicker()
        Me.dtpBesttimeScope1 = New System.Windows.Forms.DateTimePicker()
        Me.lblBesttimeScope2 = New System.Windows.Forms.Label()
        Me.lblBesttimeScope1 = New System.Windows.Forms.Label()
        Me.clbBesttimeGroup = New System.Windows.Forms.CheckedListBox()
        Me.cbBesttimeSex = New System.Windows.Forms.ComboBox()
        Me.lblBesttimeSex = New System.Windows.Forms.Label()
        Me.lblBesttimeGroup = New System.Windows.Forms.Label()
        Me.pnlDatabase = New System.Windows.Forms.Panel()
        Me.scDatabase = New System.Windows.Forms.SplitContainer()
        Me.dgvDatabase = New BESTTIME_MASTER_for_TRACK.DataGridViewEX()
        Me.dgvDatabaseView = New BESTTIME_MASTER_for_TRACK.DataGridViewEX()
        Me.pnlDatabaseView = New System.Windows.Forms.Panel()
        Me.lbDatabaseTable = New System.Windows.Forms.ListBox()
        Me.gbDatabaseFilter = New System.Windows.Forms.GroupBox()
        Me.lblDatabaseTable = New System.Windows.Forms.Label()
        Me.pnlGraph = New System.Windows.Forms.Panel()
        Me.picGraphView = New System.Windows.Forms.PictureBox()
        Me.pnlGraphView = New System.Windows.Forms.Panel()
        Me.mtxtGraphRecord2 = New System.Windows.Forms.MaskedTextBox()
        Me.lblGraphRecord2 = New System.Windows.Forms.Label()
        Me.mtxtGraphRecord1 = New System.Windows.Forms.MaskedTextBox()
        Me.lblGraphScope2 = New System.Windows.Forms.Label()
        Me.mtxtGraphScope2 = New System.Windows.Forms.MaskedTextBox()
        Me.mtxtGraphScope1 = New System.Windows.Forms.MaskedTextBox()
        Me.lblGraphScope1 = New System.Windows.Forms.Label()
        Me.lblGraphRecord1 = New System.Windows.Forms.Label()
        Me.dgvGraphName = New BESTTIME_MASTER_for_TRACK.DataGridViewEX()
        Me.lblGraphName = New System.Windows.Forms.Label()
        Me.cbGraphSex = New System.Windows.Forms.ComboBox()
        Me.lblGraphSex = New System.Windows.Forms.Label()
        Me.cbGraphGroup = New System.Windows.Forms.ComboBox()
        Me.lblGraphGroup = New System.Windows.Forms.Label()
        Me.pnlEvent = New System.Windows.Forms.Panel()
        Me.dgvEvent = New BESTTIME_MASTER_for_TRACK.DataGridViewEX()
        Me.pnlEventView = New System.Windows.Forms.Panel()
        Me.dtpEventDateScope2 = New System.Windows.Forms.DateTimePicker()
        Me.dtpEventDateScope1 = New System.Windows.Forms.DateTimePicker()
        Me.lblEventDateScope2 = New System.Windows.Forms.Label()
        Me.lblEventDateScope1 = New System.Windows.Forms.Label()
        Me.dtpEventBirthScope2 = New System.Windows.Forms.DateTimePicker()
        Me.dtpEventBirthScope1 = New System.Windows.Forms.DateTimePicker()
        Me.lblEventBirthScope2 = New System.Windows.Forms.Label()
        Me.lblEventBirthScope1 = New System.Windows.Forms.Label()
        Me.clbEventGroup = New System.Windows.Forms.CheckedListBox()
        Me.cbEventSex = New System.Windows.Forms.ComboBox()
        Me.lblEventSex = New System.Windows.Forms.Label()
        Me.cbEventEvent = New System.Windows.Forms.ComboBox()
        Me.lblEventEvent = New System.Windows.Forms.Label()
        Me.lblEventGroup = New System.Windows.Forms.Label()
        Me.msMenu.SuspendLayout()
        Me.ssStatus.SuspendLayout()
        Me.pnlIndivisual.SuspendLayout()
        Me.scIndivisualView1.Panel1.SuspendLayout()
        Me.scIndivisualView1.Panel2.SuspendLayout()
        Me.scIndivisualView1.SuspendLayout()
        CType(Me.dgvIndivisual, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvIndivisualLap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlIndivisualDetail.SuspendLayout()
        Me.pnlIndivisualView.SuspendLayout()
        Me.cmsMenu.SuspendLayout()
        Me.pnlRace.SuspendLayout()
        Me.scRaceView1.Panel1.SuspendLayout()
        Me.scRaceView1.Panel2.SuspendLayout()
        Me.scRaceView1.SuspendLayout()
        CType(Me.dgvRace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvRaceLap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRaceDetail.SuspendLayout()
        Me.pnlRaceView.SuspendLayout()
        Me.pnlBesttime.SuspendLayout()
        Me.scBesttimeView1.Panel1.SuspendLayout()
        Me.scBesttimeView1.Panel2.SuspendLayout()
        Me.scBesttimeView1.SuspendLayout()
        CType(Me.dgvBesttime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvBesttimeLap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBesttimeView.SuspendLayout()
        Me.pnlDatabase.SuspendLayout()
        Me.scDatabase.Panel1.SuspendLayout()
        Me.scDatabase.Panel2.SuspendLayout()
        Me.scDatabase.SuspendLayout()
        CType(Me.dgvDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvDatabaseView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDatabaseView.SuspendLayout()
        Me.pnlGraph.SuspendLayout()
        CType(Me.picGraphView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGraphView.SuspendLayout()
        CType(Me.dgvGraphName, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEvent.SuspendLayout()
        CType(Me.dgvEvent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEventView.SuspendLayout()
        Me.SuspendLayout()
        '
        'msMenu
        '
        Me.msMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miFile, Me.miSetup, Me.miView, Me.miHelp, Me.tscbSelectView})
        Me.msMenu.Location = New System.Drawing.Point(0, 0)
        Me.msMenu.Name = "msMenu"
        Me.msMenu.Size = New System.Drawing.Size(751, 30)
        Me.msMenu.TabIndex = 9
        Me.msMenu.Text = "MenuStrip1"
        '
        'miFile
        '
        Me.miFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiImport, Me.tsmiExport, Me.msSeparator1, Me.tsmiPrintSetup, Me.tsmiPrintPreview, Me.tsmiPrint, Me.msSeparator2, Me.tsmiRestore, Me.msSeparator3, Me.tsmiExit})
        Me.miFile.Name = "miFile"
        Me.miFile.Size = New System.Drawing.Size(85, 26)
        Me.miFile.Text = "ファイル(&F)"
        '
        'tsmiImport
        '
        Me.tsmiImport.Name = "tsmiImport"
        Me.tsmiImport.Size = New System.Drawing.Size(178, 22)
        Me.tsmiImport.Text = "インポート(&I)..."
        '
        'tsmiExport
        '
        Me.tsmiExport.Name = "tsmiExport"
        Me.tsmiExport.Size = New System.Drawing.Size(178, 22)
        Me.tsmiExport.Text = "エクスポート(&E)..."
        '
        'msSeparator1
        '
        Me.msSeparator1.Name = "msSeparator1"
        Me.msSeparator1.Size = New System.Drawing.Size(175, 6)
        '
        'tsmiPrintSetup
        '
        Me.tsmiPrintSetup.Name = "tsmiPrintSetup"
        Me.tsmiPrintSetup.Size = New System.Drawing.Size(178, 22)
        Me.tsmiPrintSetup.Text = "印刷設定(&S)..."
        '
        'tsmiPrintPreview
        '
        Me.tsmiPrintPreview.Image = CType(resources.GetObject("tsmiPrintPreview.Image"), System.Drawing.Image)
        Me.tsmiPrintPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsmiPrintPreview.Name = "tsmiPrintPreview"
        Me.tsmiPrintPreview.Size = New System.Drawing.Size(178, 22)
        Me.tsmiPrintPreview.Text = "印刷プレビュー(&V)"
        '
        'tsmiPrint
        '
        Me.tsmiPrint.Image = CType(resources.GetObject("tsmiPrint.Image"), System.Drawing.Image)
        Me.tsmiPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsmiPrint.Name = "tsmiPrint"
        Me.tsmiPrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.tsmiPrint.Size = New System.Drawing.Size(178, 22)
        Me.tsmiPrint.Text = "印刷(&P)"
        '
        'msSeparator2
        '
        Me.msSeparator2.Name = "msSeparator2"
        Me.msSeparator2.Size = New System.Drawing.Size(175, 6)
        '
        'tsmiRestore
        '
        Me.tsmiRestore.Name = "tsmiRestore"
        Me.tsmiRestore.Size = New System.Drawing.Size(178, 22)
        Me.tsmiRestore.Text = "リストア(&R)..."
        '
        'msSeparator3
        '
        Me.msSeparator3.Name = "msSeparator3"
        Me.msSeparator3.Size = New System.Drawing.Size(175, 6)
        '
        'tsmiExit
        '
        Me.tsmiExit.Name = "tsmiExit"
        Me.tsmiExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.tsmiExit.Size = New System.Drawing.Size(178, 22)
        Me.tsmiExit.Text = "終了(&X)"
        '
        'miSetup
        '
        Me.miSetup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiSetup})
        Me.miSetup.Name = "miSetup"
        Me.miSetup.Size = New System.Drawing.Size(62, 26)
        Me.miSetup.Text = "設定(&S)"
        '
        'tsmiSetup
        '
        Me.tsmiSetup.Name = "tsmiSetup"
        Me.tsmiSetup.Size = New System.Drawing.Size(130, 22)
        Me.tsmiSetup.Text = "設定(&S)..."
        '
        'miView
        '
        Me.miView.Name = "miView"
        Me.miView.Size = New System.Drawing.Size(62, 26)
        Me.miView.Text = "表示(&V)"
        '
        'miHelp
        '
        Me.miHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiHelp, Me.tsmiAbout})
        Me.miHelp.Name = "miHelp"
        Me.miHelp.Size = New System.Drawing.Size(75, 26)
        Me.miHelp.Text = "ヘルプ(&H)"
        '
        'tsmiHelp
        '
        Me.tsmiHelp.Image = CType(resources.GetObject("tsmiHelp.Image"), System.Drawing.Image)
        Me.tsmiHelp.Name = "tsmiHelp"
        Me.tsmiHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.tsmiHelp.Size = New System.Drawing.Size(178, 22)
        Me.tsmiHelp.Text = "ヘルプ(&H)"
        '
        'tsmiAbout
        '
        Me.tsmiAbout.Name = "tsmiAbout"
        Me.tsmiAbout.Size = New System.Drawing.Size(178, 22)
        Me.tsmiAbout.Text = "バージョン情報(&A)"
        '
        'tscbSelectView
        '
        Me.tscbSelectView.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tscbSelectView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscbSelectView.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.tscbSelectView.Name = "tscbSelectView"
        Me.tscbSelectView.Size = New System.Drawing.Size(150, 26)
        '
        'ssStatus
        '
        Me.ssStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsProgressBar, Me.tsStatusLabel})
        Me.ssStatus.Location = New System.Drawing.Point(0, 429)
        Me.ssStatus.Name = "ssStatus"
        Me.ssStatus.Size = New System.Drawing.Size(751, 22)
        Me.ssStatus.TabIndex = 13
        Me.ssStatus.Text = "StatusStrip1"
        '
        'tsProgressBar
        '
        Me.tsProgressBar.Name = "tsProgressBar"
        Me.tsProgressBar.Size = New System.Drawing.Size(150, 16)
        Me.tsProgressBar.Visible = False
        '
        'tsStatusLabel
        '
        Me.tsStatusLabel.Name = "tsStatusLabel"
        Me.tsStatusLabel.Size = New System.Drawing.Size(0, 17)
        '
        'pnlIndivisual
        '
        Me.pnlIndivisual.Controls.Add(Me.scIndivisualView1)
        Me.pnlIndivisual.Controls.Add(Me.pnlIndivisualDetail)
        Me.pnlIndivisual.Controls.Add(Me.pnlIndivisualView)
        Me.pnlIndivisual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlIndivisual.Location = New System.Drawing.Point(0, 30)
        Me.pnlIndivisual.Name = "pnlIndivisual"
        Me.pnlIndivisual.Size = New System.Drawing.Size(751, 399)
        Me.pnlIndivisual.TabIndex = 14
        '
        'scIndivisualView1
        '
        Me.scIndivisualView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scIndivisualView1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.scIndivisualView1.Location = New System.Drawing.Point(168, 48)
        Me.scIndivisualView1.Name = "scIndivisualView1"
        Me.scIndivisualView1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scIndivisualView1.Panel1
        '
        Me.scIndivisualView1.Panel1.Controls.Add(Me.dgvIndivisual)
        '
        'scIndivisualView1.Panel2
        '
        Me.scIndivisualView1.Panel2.Controls.Add(Me.dgvIndivisualLap)
        Me.scIndivisualView1.Size = New System.Drawing.Size(583, 351)
        Me.scIndivisualView1.SplitterDistance = 119
        Me.scIndivisualView1.TabIndex = 3
        Me.scIndivisualView1.TabStop = False
        '
        'dgvIndivisual
        '
        Me.dgvIndivisual.CellMoveVertical = False
        Me.dgvIndivisual.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvIndivisual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvIndivisual.Location = New System.Drawing.Point(0, 0)
        Me.dgvIndivisual.Name = "dgvIndivisual"
        Me.dgvIndivisual.RowTemplate.Height = 21
        Me.dgvIndivisual.Size = New System.Drawing.Size(583, 119)
        Me.dgvIndivisual.TabIndex = 0
        '
        'dgvIndivisualLap
        '
        Me.dgvIndivisualLap.CellMoveVertical = False
        Me.dgvIndivisualLap.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvIndivisualLap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvIndivisualLap.Location = New System.Drawing.Point(0, 0)
        Me.dgvIndivisualLap.Name = "dgvIndivisualLap"
        Me.dgvIndivisualLap.RowTemplate.Height = 21
        Me.dgvIndivisualLap.Size = New System.Drawing.Size(583, 228)
        Me.dgvIndivisualLap.TabIndex = 1
        '
        'pnlIndivisualDetail
        '
        Me.pnlIndivisualDetail.Controls.Add(Me.txtIndivisualDetail4)
        Me.pnlIndivisualDetail.Controls.Add(Me.lblIndivisualDetail4)
        Me.pnlIndivisualDetail.Controls.Add(Me.txtIndivisualDetail3)
        Me.pnlIndivisualDetail.Controls.Add(Me.lblIndivisualDetail3)
        Me.pnlIndivisualDetail.Controls.Add(Me.txtIndivisualDetail2)
        Me.pnlIndivisualDetail.Controls.Add(Me.lblIndivisualDetail2)
        Me.pnlIndivisualDetail.Controls.Add(Me.txtIndivisualDetail1)
        Me.pnlIndivisualDetail.Controls.Add(Me.lblIndivisualDetail1)
        Me.pnlIndivisualDetail.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlIndivisualDetail.Location = New System.Drawing.Point(168, 0)
        Me.pnlIndivisualDetail.Name = "pnlIndivisualDetail"
        Me.pnlIndivisualDetail.Size = New System.Drawing.Size(583, 48)
        Me.pnlIndivisualDetail.TabIndex = 2
        '
        'txtIndivisualDetail4
        '
        Me.txtIndivisualDetail4.BackColor = System.Drawing.Color.White
        Me.txtIndivisualDetail4.Location = New System.Drawing.Point(552, 16)
        Me.txtIndivisualDetail4.Name = "txtIndivisualDetail4"
        Me.txtIndivisualDetail4.ReadOnly = True
        Me.txtIndivisualDetail4.Size = New System.Drawing.Size(62, FILTER_HEIGHT)
        Me.txtIndivisualDetail4.TabIndex = 15
        Me.txtIndivisualDetail4.TabStop = False
        Me.txtIndivisualDetail4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIndivisualDetail4
        '
        Me.lblIndivisualDetail4.AutoSize = True
        Me.lblIndivisualDetail4.Location = New System.Drawing.Point(520, 19)
        Me.lblIndivisualDetail4.Name = "lblIndivisualDetail4"
        Me.lblIndivisualDetail4.Size = New System.Drawing.Size(29, 12)
        Me.lblIndivisualDetail4.TabIndex = 14
        Me.lblIndivisualDetail4.Text = "性別"
        '
        'txtIndivisualDetail3
        '
        Me.txtIndivisualDetail3.BackColor = System.Drawing.Color.White
        Me.txtIndivisualDetail3.Location = New System.Drawing.Point(416, 16)
        Me.txtIndivisualDetail3.Name = "txtIndivisualDetail3"
        Me.txtIndivisualDetail3.ReadOnly = True
        Me.txtIndivisualDetail3.Size = New System.Drawing.Size(88, FILTER_HEIGHT)
        Me.txtIndivisualDetail3.TabIndex = 13
        Me.txtIndivisualDetail3.TabStop = False
        Me.txtIndivisualDetail3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIndivisualDetail3
        '
        Me.lblIndivisualDetail3.AutoSize = True
        Me.lblIndivisualDetail3.Location = New System.Drawing.Point(360, 19)
        Me.lblIndivisualDetail3.Name = "lblIndivisualDetail3"
        Me.lblIndivisualDetail3.Size = New System.Drawing.Size(53, 12)
        Me.lblIndivisualDetail3.TabIndex = 12
        Me.lblIndivisualDetail3.Text = "生年月日"
        '
        'txtIndivisualDetail2
        '
        Me.txtIndivisualDetail2.BackColor = System.Drawing.Color.White
        Me.txtIndivisualDetail2.Location = New System.Drawing.Point(216, 16)
        Me.txtIndivisualDetail2.Name = "txtIndivisualDetail2"
        Me.txtIndivisualDetail2.ReadOnly = True
        Me.txtIndivisualDetail2.Size = New System.Drawing.Size(128, FILTER_HEIGHT)
        Me.txtIndivisualDetail2.TabIndex = 11
        Me.txtIndivisualDetail2.TabStop = False
        '
        'lblIndivisualDetail2
        '
        Me.lblIndivisualDetail2.AutoSize = True
        Me.lblIndivisualDetail2.Location = New System.Drawing.Point(176, 19)
        Me.lblIndivisualDetail2.Name = "lblIndivisualDetail2"
        Me.lblIndivisualDetail2.Size = New System.Drawing.Size(36, 12)
        Me.lblIndivisualDetail2.TabIndex = 10
        Me.lblIndivisualDetail2.Text = "ﾌﾘｶﾞﾅ"
        '
        'txtIndivisualDetail1
        '
        Me.txtIndivisualDetail1.BackColor = System.Drawing.Color.White
        Me.txtIndivisualDetail1.Location = New System.Drawing.Point(32, 16)
        Me.txtIndivisualDetail1.Name = "txtIndivisualDetail1"
        Me.txtIndivisualDetail1.ReadOnly = True
        Me.txtIndivisualDetail1.Size = New System.Drawing.Size(128, FILTER_HEIGHT)
        Me.txtIndivisualDetail1.TabIndex = 9
        Me.txtIndivisualDetail1.TabStop = False
        '
        'lblIndivisualDetail1
        '
        Me.lblIndivisualDetail1.AutoSize = True
        Me.lblIndivisualDetail1.Location = New System.Drawing.Point(0, 19)
        Me.lblIndivisualDetail1.Name = "lblIndivisualDetail1"
        Me.lblIndivisualDetail1.Size = New System.Drawing.Size(29, 12)
        Me.lblIndivisualDetail1.TabIndex = 8
        Me.lblIndivisualDetail1.Text = "氏名"
        '
        'pnlIndivisualView
        '
        Me.pnlIndivisualView.Controls.Add(Me.dtpIndivisualScope2)
        Me.pnlIndivisualView.Controls.Add(Me.dtpIndivisualScope1)
        Me.pnlIndivisualView.Controls.Add(Me.lblIndivisualScope2)
        Me.pnlIndivisualView.Controls.Add(Me.lblIndivisualScope1)
        Me.pnlIndivisualView.Controls.Add(Me.lbIndivisualName)
        Me.pnlIndivisualView.Controls.Add(Me.lblIndivisualName)
        Me.pnlIndivisualView.Controls.Add(Me.cbIndivisualSex)
        Me.pnlIndivisualView.Controls.Add(Me.lblIndivisualSex)
        Me.pnlIndivisualView.Controls.Add(Me.cbIndivisualGroup)
        Me.pnlIndivisualView.Controls.Add(Me.lblIndivisualGroup)
        Me.pnlIndivisualView.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlIndivisualView.Location = New System.Drawing.Point(0, 0)
        Me.pnlIndivisualView.Name = "pnlIndivisualView"
        Me.pnlIndivisualView.Size = New System.Drawing.Size(168, 399)
        Me.pnlIndivisualView.TabIndex = 0
        '
        'dtpIndivisualScope2
        '
        Me.dtpIndivisualScope2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpIndivisualScope2.Location = New System.Drawing.Point(40, 368)
        Me.dtpIndivisualScope2.Name = "dtpIndivisualScope2"
        Me.dtpIndivisualScope2.Size = New System.Drawing.Size(112, FILTER_HEIGHT)
        Me.dtpIndivisualScope2.TabIndex = 5
        '
        'dtpIndivisualScope1
        '
        Me.dtpIndivisualScope1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpIndivisualScope1.Location = New System.Drawing.Point(16, 344)
        Me.dtpIndivisualScope1.Name = "dtpIndivisualScope1"
        Me.dtpIndivisualScope1.Size = New System.Drawing.Size(112, FILTER_HEIGHT)
        Me.dtpIndivisualScope1.TabIndex = 4
        '
        'lblIndivisualScope2
        '
        Me.lblIndivisualScope2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblIndivisualScope2.AutoSize = True
        Me.lblIndivisualScope2.Location = New System.Drawing.Point(16, 372)
        Me.lblIndivisualScope2.Name = "lblIndivisualScope2"
        Me.lblIndivisualScope2.Size = New System.Drawing.Size(17, 12)
        Me.lblIndivisualScope2.TabIndex = 36
        Me.lblIndivisualScope2.Text = "～"
        '
        'lblIndivisualScope1
        '
        Me.lblIndivisualScope1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblIndivisualScope1.AutoSize = True
        Me.lblIndivisualScope1.Location = New System.Drawing.Point(16, 328)
        Me.lblIndivisualScope1.Name = "lblIndivisualScope1"
        Me.lblIndivisualScope1.Size = New System.Drawing.Size(61, 12)
        Me.lblIndivisualScope1.TabIndex = 35
        Me.lblIndivisualScope1.Text = "範囲(日付)"
        '
        'lbIndivisualName
        '
        Me.lbIndivisualName.ContextMenuStrip = Me.cmsMenu
        Me.lbIndivisualName.FormattingEnabled = True
        Me.lbIndivisualName.ItemHeight = 12
        Me.lbIndivisualName.Location = New System.Drawing.Point(16, 128)
        Me.lbIndivisualName.Name = "lbIndivisualName"
        Me.lbIndivisualName.Size = New System.Drawing.Size(FILTER_WIDTH, 184)
        Me.lbIndivisualName.TabIndex = 3
        '
        'cmsMenu
        '
        Me.cmsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsHideColumn, Me.cmsCopy, Me.cmsSeparator, Me.cmsClear, Me.cmsRowDelete, Me.cmsDataMove})
        Me.cmsMenu.Name = "cmsMemu"
        Me.cmsMenu.Size = New System.Drawing.Size(178, 120)
        '
        'cmsHideColumn
        '
        Me.cmsHideColumn.Name = "cmsHideColumn"
        Me.cmsHideColumn.Size = New System.Drawing.Size(177, 22)
        Me.cmsHideColumn.Text = "非表示(&H)"
        '
        'cmsCopy
        '
        Me.cmsCopy.Name = "cmsCopy"
        Me.cmsCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.cmsCopy.Size = New System.Drawing.Size(177, 22)
        Me.cmsCopy.Text = "コピー(&C)"
        '
        'cmsSeparator
        '
        Me.cmsSeparator.Name = "cmsSeparator"
        Me.cmsSeparator.Size = New System.Drawing.Size(174, 6)
        '
        'cmsClear
        '
        Me.cmsClear.Name = "cmsClear"
        Me.cmsClear.Size = New System.Drawing.Size(177, 22)
        Me.cmsClear.Text = "値のクリア(&N)"
        '
        'cmsRowDelete
        '
        Me.cmsRowDelete.Name = "cmsRowDelete"
        Me.cmsRowDelete.Size = New System.Drawing.Size(177, 22)
        Me.cmsRowDelete.Text = "行の削除(&R)"
        '
        'cmsDataMove
        '
        Me.cmsDataMove.Name = "cmsDataMove"
        Me.cmsDataMove.Size = New System.Drawing.Size(177, 22)
        Me.cmsDataMove.Text = "データ移動...(&M)"
        '
        'lblIndivisualName
        '
        Me.lblIndivisualName.AutoSize = True
        Me.lblIndivisualName.Location = New System.Drawing.Point(16, 112)
        Me.lblIndivisualName.Name = "lblIndivisualName"
        Me.lblIndivisualName.Size = New System.Drawing.Size(29, 12)
        Me.lblIndivisualName.TabIndex = 4
        Me.lblIndivisualName.Text = "氏名"
        '
        'cbIndivisualSex
        '
        Me.cbIndivisualSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIndivisualSex.FormattingEnabled = True
        Me.cbIndivisualSex.Location = New System.Drawing.Point(16, 80)
        Me.cbIndivisualSex.Name = "cbIndivisualSex"
        Me.cbIndivisualSex.Size = New System.Drawing.Size(FILTER_WIDTH, 20)
        Me.cbIndivisualSex.TabIndex = 2
        '
        'lblIndivisualSex
        '
        Me.lblIndivisualSex.AutoSize = True
        Me.lblIndivisualSex.Location = New System.Drawing.Point(16, 64)
        Me.lblIndivisualSex.Name = "lblIndivisualSex"
        Me.lblIndivisualSex.Size = New System.Drawing.Size(29, 12)
        Me.lblIndivisualSex.TabIndex = 2
        Me.lblIndivisualSex.Text = "性別"
        '
        'cbIndivisualGroup
        '
        Me.cbIndivisualGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbIndivisualGroup.FormattingEnabled = True
        Me.cbIndivisualGroup.Location = New System.Drawing.Point(16, 32)
        Me.cbIndivisualGroup.Name = "cbIndivisualGroup"
        Me.cbIndivisualGroup.Size = New System.Drawing.Size(FILTER_WIDTH, 20)
        Me.cbIndivisualGroup.TabIndex = 1
        '
        'lblIndivisualGroup
        '
        Me.lblIndivisualGroup.AutoSize = True
        Me.lblIndivisualGroup.Location = New System.Drawing.Point(16, 16)
        Me.lblIndivisualGroup.Name = "lblIndivisualGroup"
        Me.lblIndivisualGroup.Size = New System.Drawing.Size(43, 12)
        Me.lblIndivisualGroup.TabIndex = 0
        Me.lblIndivisualGroup.Text = "グループ"
        '
        'pnlRace
        '
        Me.pnlRace.Controls.Add(Me.scRaceView1)
        Me.pnlRace.Controls.Add(Me.pnlRaceDetail)
        Me.pnlRace.Controls.Add(Me.pnlRaceView)
        Me.pnlRace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRace.Location = New System.Drawing.Point(0, 30)
        Me.pnlRace.Name = "pnlRace"
        Me.pnlRace.Size = New System.Drawing.Size(751, 399)
        Me.pnlRace.TabIndex = 17
        '
        'scRaceView1
        '
        Me.scRaceView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scRaceView1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.scRaceView1.Location = New System.Drawing.Point(168, 48)
        Me.scRaceView1.Name = "scRaceView1"
        Me.scRaceView1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scRaceView1.Panel1
        '
        Me.scRaceView1.Panel1.Controls.Add(Me.dgvRace)
        '
        'scRaceView1.Panel2
        '
        Me.scRaceView1.Panel2.Controls.Add(Me.dgvRaceLap)
        Me.scRaceView1.Size = New System.Drawing.Size(583, 351)
        Me.scRaceView1.SplitterDistance = 119
        Me.scRaceView1.TabIndex = 4
        Me.scRaceView1.TabStop = False
        '
        'dgvRace
        '
        Me.dgvRace.CellMoveVertical = False
        Me.dgvRace.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRace.Location = New System.Drawing.Point(0, 0)
        Me.dgvRace.Name = "dgvRace"
        Me.dgvRace.RowTemplate.Height = 21
        Me.dgvRace.Size = New System.Drawing.Size(583, 119)
        Me.dgvRace.TabIndex = 0
        '
        'dgvRaceLap
        '
        Me.dgvRaceLap.CellMoveVertical = False
        Me.dgvRaceLap.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRaceLap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRaceLap.Location = New System.Drawing.Point(0, 0)
        Me.dgvRaceLap.Name = "dgvRaceLap"
        Me.dgvRaceLap.RowTemplate.Height = 21
        Me.dgvRaceLap.Size = New System.Drawing.Size(583, 228)
        Me.dgvRaceLap.TabIndex = 1
        '
        'pnlRaceDetail
        '
        Me.pnlRaceDetail.Controls.Add(Me.txtRaceDetail3)
        Me.pnlRaceDetail.Controls.Add(Me.lblRaceDetail3)
        Me.pnlRaceDetail.Controls.Add(Me.txtRaceDetail2)
        Me.pnlRaceDetail.Controls.Add(Me.lblRaceDetail2)
        Me.pnlRaceDetail.Controls.Add(Me.txtRaceDetail1)
        Me.pnlRaceDetail.Controls.Add(Me.lblRaceDetail1)
        Me.pnlRaceDetail.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRaceDetail.Location = New System.Drawing.Point(168, 0)
        Me.pnlRaceDetail.Name = "pnlRaceDetail"
        Me.pnlRaceDetail.Size = New System.Drawing.Size(583, 48)
        Me.pnlRaceDetail.TabIndex = 3
        '
        'txtRaceDetail3
        '
        Me.txtRaceDetail3.BackColor = System.Drawing.Color.White
        Me.txtRaceDetail3.Location = New System.Drawing.Point(360, 16)
        Me.txtRaceDetail3.Name = "txtRaceDetail3"
        Me.txtRaceDetail3.ReadOnly = True
        Me.txtRaceDetail3.Size = New System.Drawing.Size(FILTER_WIDTH, FILTER_HEIGHT)
        Me.txtRaceDetail3.TabIndex = 5
        Me.txtRaceDetail3.TabStop = False
        '
        'lblRaceDetail3
        '
        Me.lblRaceDetail3.AutoSize = True
        Me.lblRaceDetail3.Location = New System.Drawing.Point(328, 19)
        Me.lblRaceDetail3.Name = "lblRaceDetail3"
        Me.lblRaceDetail3.Size = New System.Drawing.Size(29, 12)
        Me.lblRaceDetail3.TabIndex = 4
        Me.lblRaceDetail3.Text = "会場"
        '
        'txtRaceDetail2
        '
        Me.txtRaceDetail2.BackColor = System.Drawing.Color.White
        Me.txtRaceDetail2.Location = New System.Drawing.Point(216, 16)
        Me.txtRaceDetail2.Name = "txtRaceDetail2"
        Me.txtRaceDetail2.ReadOnly = True
        Me.txtRaceDetail2.Size = New System.Drawing.Size(96, FILTER_HEIGHT)
        Me.txtRaceDetail2.TabIndex = 3
        Me.txtRaceDetail2.TabStop = False
        Me.txtRaceDetail2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblRaceDetail2
        '
        Me.lblRaceDetail2.AutoSize = True
        Me.lblRaceDetail2.Location = New System.Drawing.Point(184, 19)
        Me.lblRaceDetail2.Name = "lblRaceDetail2"
        Me.lblRaceDetail2.Size = New System.Drawing.Size(29, 12)
        Me.lblRaceDetail2.TabIndex = 2
        Me.lblRaceDetail2.Text = "日付"
        '
        'txtRaceDetail1
        '
        Me.txtRaceDetail1.BackColor = System.Drawing.Color.White
        Me.txtRaceDetail1.Location = New System.Drawing.Point(32, 16)
        Me.txtRaceDetail1.Name = "txtRaceDetail1"
        Me.txtRaceDetail1.ReadOnly = True
        Me.txtRaceDetail1.Size = New System.Drawing.Size(FILTER_WIDTH, FILTER_HEIGHT)
        Me.txtRaceDetail1.TabIndex = 1
        Me.txtRaceDetail1.TabStop = False
        '
        'lblRaceDetail1
        '
        Me.lblRaceDetail1.AutoSize = True
        Me.lblRaceDetail1.Location = New System.Drawing.Point(0, 19)
        Me.lblRaceDetail1.Name = "lblRaceDetail1"
        Me.lblRaceDetail1.Size = New System.Drawing.Size(29, 12)
        Me.lblRaceDetail1.TabIndex = 0
        Me.lblRaceDetail1.Text = "大会"
        '
        'pnlRaceView
        '
        Me.pnlRaceView.Controls.Add(Me.dtpRaceScope2)
        Me.pnlRaceView.Controls.Add(Me.dtpRaceScope1)
        Me.pnlRaceView.Controls.Add(Me.RaceScope2)
        Me.pnlRaceView.Controls.Add(Me.lblRaceScope1)
        Me.pnlRaceView.Controls.Add(Me.lbRaceName)
        Me.pnlRaceView.Controls.Add(Me.cbRaceSex)
        Me.pnlRaceView.Controls.Add(Me.lblRaceSex)
        Me.pnlRaceView.Controls.Add(Me.lblRaceName)
        Me.pnlRaceView.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlRaceView.Location = New System.Drawing.Point(0, 0)
        Me.pnlRaceView.Name = "pnlRaceView"
        Me.pnlRaceView.Size = New System.Drawing.Size(168, 399)
        Me.pnlRaceView.TabIndex = 1
        '
        'dtpRaceScope2
        '
        Me.dtpRaceScope2.Location = New System.Drawing.Point(40, 56)
        Me.dtpRaceScope2.Name = "dtpRaceScope2"
        Me.dtpRaceScope2.Size = New System.Drawing.Size(112, FILTER_HEIGHT)
        Me.dtpRaceScope2.TabIndex = 2
        '
        'dtpRaceScope1
        '
        Me.dtpRaceScope1.Location = New System.Drawing.Point(16, 32)
        Me.dtpRaceScope1.Name = "dtpRaceScope1"
        Me.dtpRaceScope1.Size = New System.Drawing.Size(112, FILTER_HEIGHT)
        Me.dtpRaceScope1.TabIndex = 1
        '
        'RaceScope2
        '
        Me.RaceScope2.AutoSize = True
        Me.RaceScope2.Location = New System.Drawing.Point(16, 60)
        Me.RaceScope2.Name = "RaceScope2"
        Me.RaceScope2.Size = New System.Drawing.Size(17, 12)
        Me.RaceScope2.TabIndex = 40
        Me.RaceScope2.Text = "～"
        '
        'lblRaceScope1
        '
        Me.lblRaceScope1.AutoSize = True
        Me.lblRaceScope1.Location = New System.Drawing.Point(16, 16)
        Me.lblRaceScope1.Name = "lblRaceScope1"
        Me.lblRaceScope1.Size = New System.Drawing.Size(61, 12)
        Me.lblRaceScope1.TabIndex = 39
        Me.lblRaceScope1.Text = "範囲(日付)"
        '
        'lbRaceName
        '
        Me.lbRaceName.ContextMenuStrip = Me.cmsMenu
        Me.lbRaceName.FormattingEnabled = True
        Me.lbRaceName.ItemHeight = 12
        Me.lbRaceName.Location = New System.Drawing.Point(16, 104)
        Me.lbRaceName.Name = "lbRaceName"
        Me.lbRaceName.Size = New System.Drawing.Size(FILTER_WIDTH, 112)
        Me.lbRaceName.TabIndex = 3
        '
        'cbRaceSex
        '
        Me.cbRaceSex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbRaceSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRaceSex.FormattingEnabled = True
        Me.cbRaceSex.Location = New System.Drawing.Point(16, 370)
        Me.cbRaceSex.Name = "cbRaceSex"
        Me.cbRaceSex.Size = New System.Drawing.Size(FILTER_WIDTH, 20)
        Me.cbRaceSex.TabIndex = 4
        '
        'lblRaceSex
        '
        Me.lblRaceSex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRaceSex.AutoSize = True
        Me.lblRaceSex.Location = New System.Drawing.Point(16, 354)
        Me.lblRaceSex.Name = "lblRaceSex"
        Me.lblRaceSex.Size = New System.Drawing.Size(29, 12)
        Me.lblRaceSex.TabIndex = 11
        Me.lblRaceSex.Text = "性別"
        '
        'lblRaceName
        '
        Me.lblRaceName.AutoSize = True
        Me.lblRaceName.Location = New System.Drawing.Point(16, 88)
        Me.lblRaceName.Name = "lblRaceName"
        Me.lblRaceName.Size = New System.Drawing.Size(29, 12)
        Me.lblRaceName.TabIndex = 4
        Me.lblRaceName.Text = "大会"
        '
        'pnlBesttime
        '
        Me.pnlBesttime.Controls.Add(Me.scBesttimeView1)
        Me.pnlBesttime.Controls.Add(Me.pnlBesttimeView)
        Me.pnlBesttime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBesttime.Location = New System.Drawing.Point(0, 30)
        Me.pnlBesttime.Name = "pnlBesttime"
        Me.pnlBesttime.Size = New System.Drawing.Size(751, 399)
        Me.pnlBesttime.TabIndex = 18
        '
        'scBesttimeView1
        '
        Me.scBesttimeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scBesttimeView1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.scBesttimeView1.Location = New System.Drawing.Point(168, 0)
        Me.scBesttimeView1.Name = "scBesttimeView1"
        Me.scBesttimeView1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scBesttimeView1.Panel1
        '
        Me.scBesttimeView1.Panel1.Controls.Add(Me.dgvBesttime)
        '
        'scBesttimeView1.Panel2
        '
        Me.scBesttimeView1.Panel2.Controls.Add(Me.dgvBesttimeLap)
        Me.scBesttimeView1.Size = New System.Drawing.Size(583, 399)
        Me.scBesttimeView1.SplitterDistance = 167
        Me.scBesttimeView1.TabIndex = 2
        Me.scBesttimeView1.TabStop = False
        '
        'dgvBesttime
        '
        Me.dgvBesttime.CellMoveVertical = False
        Me.dgvBesttime.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBesttime.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvBesttime.Location = New System.Drawing.Point(0, 0)
        Me.dgvBesttime.Name = "dgvBesttime"
        Me.dgvBesttime.RowTemplate.Height = 21
        Me.dgvBesttime.Size = New System.Drawing.Size(583, 167)
        Me.dgvBesttime.TabIndex = 0
        '
        'dgvBesttimeLap
        '
        Me.dgvBesttimeLap.CellMoveVertical = False
        Me.dgvBesttimeLap.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBesttimeLap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvBesttimeLap.Location = New System.Drawing.Point(0, 0)
        Me.dgvBesttimeLap.Name = "dgvBesttimeLap"
        Me.dgvBesttimeLap.RowTemplate.Height = 21
        Me.dgvBesttimeLap.Size = New System.Drawing.Size(583, 228)
        Me.dgvBesttimeLap.TabIndex = 1
        '
        'pnlBesttimeView
        '
        Me.pnlBesttimeView.Controls.Add(Me.dtpBesttimeScope2)
        Me.pnlBesttimeView.Controls.Add(Me.dtpBesttimeScope1)
        Me.pnlBesttimeView.Controls.Add(Me.lblBesttimeScope2)
        Me.pnlBesttimeView.Controls.Add(Me.lblBesttimeScope1)
        Me.pnlBesttimeView.Controls.Add(Me.clbBesttimeGroup)
        Me.pnlBesttimeView.Controls.Add(Me.cbBesttimeSex)
        Me.pnlBesttimeView.Controls.Add(Me.lblBesttimeSex)
        Me.pnlBesttimeView.Controls.Add(Me.lblBesttimeGroup)
        Me.pnlBesttimeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlBesttimeView.Location = New System.Drawing.Point(0, 0)
        Me.pnlBesttimeView.Name = "pnlBesttimeView"
        Me.pnlBesttimeView.Size = New System.Drawing.Size(168, 399)
        Me.pnlBesttimeView.TabIndex = 1
        '
        'dtpBesttimeScope2
        '
        Me.dtpBesttimeScope2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpBesttimeScope2.Location = New System.Drawing.Point(40, 370)
        Me.dtpBesttimeScope2.Name = "dtpBesttimeScope2"
        Me.dtpBesttimeScope2.Size = New System.Drawing.Size(112, FILTER_HEIGHT)
        Me.dtpBesttimeScope2.TabIndex = 4
        '
        'dtpBesttimeScope1
        '
        Me.dtpBesttimeScope1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpBesttimeScope1.Location = New System.Drawing.Point(16, 346)
        Me.dtpBesttimeScope1.Name = "dtpBesttimeScope1"
        Me.dtpBesttimeScope1.Size = New System.Drawing.Size(112, FILTER_HEIGHT)
        Me.dtpBesttimeScope1.TabIndex = 3
        '
        'lblBesttimeScope2
        '
        Me.lblBesttimeScope2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBesttimeScope2.AutoSize = True
        Me.lblBesttimeScope2.Location = New System.Drawing.Point(16, 374)
        Me.lblBesttimeScope2.Name = "lblBesttimeScope2"
        Me.lblBesttimeScope2.Size = New System.Drawing.Size(17, 12)
        Me.lblBesttimeScope2.TabIndex = 32
        Me.lblBesttimeScope2.Text = "～"
        '
        'lblBesttimeScope1
        '
        Me.lblBesttimeScope1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBesttimeScope1.AutoSize = True
        Me.lblBesttimeScope1.Location = New System.Drawing.Point(16, 330)
        Me.lblBesttimeScope1.Name = "lblBesttimeScope1"
        Me.lblBesttimeScope1.Size = New System.Drawing.Size(85, 12)
        Me.lblBesttimeScope1.TabIndex = 31
        Me.lblBesttimeScope1.Text = "範囲(生年月日)"
        '
        'clbBesttimeGroup
        '
        Me.clbBesttimeGroup.FormattingEnabled = True
        Me.clbBesttimeGroup.Location = New System.Drawing.Point(16, 32)
        Me.clbBesttimeGroup.Name = "clbBesttimeGroup"
        Me.clbBesttimeGroup.Size = New System.Drawing.Size(FILTER_WIDTH, 158)
        Me.clbBesttimeGroup.TabIndex = 1
        '
        'cbBesttimeSex
        '
        Me.cbBesttimeSex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbBesttimeSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBesttimeSex.FormattingEnabled = True
        Me.cbBesttimeSex.Location = New System.Drawing.Point(16, 298)
        Me.cbBesttimeSex.Name = "cbBesttimeSex"
        Me.cbBesttimeSex.Size = New System.Drawing.Size(FILTER_WIDTH, 20)
        Me.cbBesttimeSex.TabIndex = 2
        '
        'lblBesttimeSex
        '
        Me.lblBesttimeSex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBesttimeSex.AutoSize = True
        Me.lblBesttimeSex.Location = New System.Drawing.Point(16, 282)
        Me.lblBesttimeSex.Name = "lblBesttimeSex"
        Me.lblBesttimeSex.Size = New System.Drawing.Size(29, 12)
        Me.lblBesttimeSex.TabIndex = 2
        Me.lblBesttimeSex.Text = "性別"
        '
        'lblBesttimeGroup
        '
        Me.lblBesttimeGroup.AutoSize = True
        Me.lblBesttimeGroup.Location = New System.Drawing.Point(16, 16)
        Me.lblBesttimeGroup.Name = "lblBesttimeGroup"
        Me.lblBesttimeGroup.Size = New System.Drawing.Size(43, 12)
        Me.lblBesttimeGroup.TabIndex = 0
        Me.lblBesttimeGroup.Text = "グループ"
        '
        'pnlDatabase
        '
        Me.pnlDatabase.Controls.Add(Me.scDatabase)
        Me.pnlDatabase.Controls.Add(Me.pnlDatabaseView)
        Me.pnlDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDatabase.Location = New System.Drawing.Point(0, 30)
        Me.pnlDatabase.Name = "pnlDatabase"
        Me.pnlDatabase.Size = New System.Drawing.Size(751, 399)
        Me.pnlDatabase.TabIndex = 19
        '
        'scDatabase
        '
        Me.scDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scDatabase.Location = New System.Drawing.Point(168, 0)
        Me.scDatabase.Name = "scDatabase"
        '
        'scDatabase.Panel1
        '
        Me.scDatabase.Panel1.Controls.Add(Me.dgvDatabase)
        '
        'scDatabase.Panel2
        '
        Me.scDatabase.Panel2.Controls.Add(Me.dgvDatabaseView)
        Me.scDatabase.Size = New System.Drawing.Size(583, 399)
        Me.scDatabase.SplitterDistance = 232
        Me.scDatabase.TabIndex = 4
        Me.scDatabase.TabStop = False
        '
        'dgvDatabase
        '
        Me.dgvDatabase.CellMoveVertical = False
        Me.dgvDatabase.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDatabase.Location = New System.Drawing.Point(0, 0)
        Me.dgvDatabase.Name = "dgvDatabase"
        Me.dgvDatabase.RowTemplate.Height = 21
        Me.dgvDatabase.Size = New System.Drawing.Size(232, 399)
        Me.dgvDatabase.TabIndex = 5
        '
        'dgvDatabaseView
        '
        Me.dgvDatabaseView.CellMoveVertical = False
        Me.dgvDatabaseView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDatabaseView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDatabaseView.Location = New System.Drawing.Point(0, 0)
        Me.dgvDatabaseView.Name = "dgvDatabaseView"
        Me.dgvDatabaseView.RowTemplate.Height = 21
        Me.dgvDatabaseView.Size = New System.Drawing.Size(347, 399)
        Me.dgvDatabaseView.TabIndex = 6
        '
        'pnlDatabaseView
        '
        Me.pnlDatabaseView.Controls.Add(Me.lbDatabaseTable)
        Me.pnlDatabaseView.Controls.Add(Me.gbDatabaseFilter)
        Me.pnlDatabaseView.Controls.Add(Me.lblDatabaseTable)
        Me.pnlDatabaseView.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlDatabaseView.Location = New System.Drawing.Point(0, 0)
        Me.pnlDatabaseView.Name = "pnlDatabaseView"
        Me.pnlDatabaseView.Size = New System.Drawing.Size(168, 399)
        Me.pnlDatabaseView.TabIndex = 1
        '
        'lbDatabaseTable
        '
        Me.lbDatabaseTable.FormattingEnabled = True
        Me.lbDatabaseTable.ItemHeight = 12
        Me.lbDatabaseTable.Location = New System.Drawing.Point(16, 32)
        Me.lbDatabaseTable.Name = "lbDatabaseTable"
        Me.lbDatabaseTable.Size = New System.Drawing.Size(FILTER_WIDTH, 160)
        Me.lbDatabaseTable.TabIndex = 2
        '
        'gbDatabaseFilter
        '
        Me.gbDatabaseFilter.Location = New System.Drawing.Point(8, 208)
        Me.gbDatabaseFilter.Name = "gbDatabaseFilter"
        Me.gbDatabaseFilter.Size = New System.Drawing.Size(152, 112)
        Me.gbDatabaseFilter.TabIndex = 3
        Me.gbDatabaseFilter.TabStop = False
        Me.gbDatabaseFilter.Text = "フィルタ"
        '
        'lblDatabaseTable
        '
        Me.lblDatabaseTable.AutoSize = True
        Me.lblDatabaseTable.Location = New System.Drawing.Point(16, 16)
        Me.lblDatabaseTable.Name = "lblDatabaseTable"
        Me.lblDatabaseTable.Size = New System.Drawing.Size(62, 12)
        Me.lblDatabaseTable.TabIndex = 7
        Me.lblDatabaseTable.Text = "データベース"
        '
        'pnlGraph
        '
        Me.pnlGraph.Controls.Add(Me.picGraphView)
        Me.pnlGraph.Controls.Add(Me.pnlGraphView)
        Me.pnlGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGraph.Location = New System.Drawing.Point(0, 30)
        Me.pnlGraph.Name = "pnlGraph"
        Me.pnlGraph.Size = New System.Drawing.Size(751, 399)
        Me.pnlGraph.TabIndex = 21
        '
        'picGraphView
        '
        Me.picGraphView.BackColor = System.Drawing.Color.White
        Me.picGraphView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picGraphView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picGraphView.Location = New System.Drawing.Point(216, 0)
        Me.picGraphView.Name = "picGraphView"
        Me.picGraphView.Size = New System.Drawing.Size(535, 399)
        Me.picGraphView.TabIndex = 4
        Me.picGraphView.TabStop = False
        '
        'pnlGraphView
        '
        Me.pnlGraphView.Controls.Add(Me.mtxtGraphRecord2)
        Me.pnlGraphView.Controls.Add(Me.lblGraphRecord2)
        Me.pnlGraphView.Controls.Add(Me.mtxtGraphRecord1)
        Me.pnlGraphView.Controls.Add(Me.lblGraphScope2)
        Me.pnlGraphView.Controls.Add(Me.mtxtGraphScope2)
        Me.pnlGraphView.Controls.Add(Me.mtxtGraphScope1)
        Me.pnlGraphView.Controls.Add(Me.lblGraphScope1)
        Me.pnlGraphView.Controls.Add(Me.lblGraphRecord1)
        Me.pnlGraphView.Controls.Add(Me.dgvGraphName)
        Me.pnlGraphView.Controls.Add(Me.lblGraphName)
        Me.pnlGraphView.Controls.Add(Me.cbGraphSex)
        Me.pnlGraphView.Controls.Add(Me.lblGraphSex)
        Me.pnlGraphView.Controls.Add(Me.cbGraphGroup)
        Me.pnlGraphView.Controls.Add(Me.lblGraphGroup)
        Me.pnlGraphView.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlGraphView.Location = New System.Drawing.Point(0, 0)
        Me.pnlGraphView.Name = "pnlGraphView"
        Me.pnlGraphView.Size = New System.Drawing.Size(216, 399)
        Me.pnlGraphView.TabIndex = 1
        '
        'mtxtGraphRecord2
        '
        Me.mtxtGraphRecord2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.mtxtGraphRecord2.Location = New System.Drawing.Point(120, 322)
        Me.mtxtGraphRecord2.Mask = "0:00:00.00"
        Me.mtxtGraphRecord2.Name = "mtxtGraphRecord2"
        Me.mtxtGraphRecord2.Size = New System.Drawing.Size(80, FILTER_HEIGHT)
        Me.mtxtGraphRecord2.TabIndex = 5
        Me.mtxtGraphRecord2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblGraphRecord2
        '
        Me.lblGraphRecord2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblGraphRecord2.Location = New System.Drawing.Point(96, 322)
        Me.lblGraphRecord2.Name = "lblGraphRecord2"
        Me.lblGraphRecord2.Size = New System.Drawing.Size(24, 16)
        Me.lblGraphRecord2.TabIndex = 36
        Me.lblGraphRecord2.Text = "～"
        Me.lblGraphRecord2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mtxtGraphRecord1
        '
        Me.mtxtGraphRecord1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.mtxtGraphRecord1.Location = New System.Drawing.Point(16, 322)
        Me.mtxtGraphRecord1.Mask = "0:00:00.00"
        Me.mtxtGraphRecord1.Name = "mtxtGraphRecord1"
        Me.mtxtGraphRecord1.Size = New System.Drawing.Size(80, FILTER_HEIGHT)
        Me.mtxtGraphRecord1.TabIndex = 4
        Me.mtxtGraphRecord1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblGraphScope2
        '
        Me.lblGraphScope2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblGraphScope2.Location = New System.Drawing.Point(96, 370)
        Me.lblGraphScope2.Name = "lblGraphScope2"
        Me.lblGraphScope2.Size = New System.Drawing.Size(24, 16)
        Me.lblGraphScope2.TabIndex = 33
        Me.lblGraphScope2.Text = "～"
        Me.lblGraphScope2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mtxtGraphScope2
        '
        Me.mtxtGraphScope2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.mtxtGraphScope2.Location = New System.Drawing.Point(120, 370)
        Me.mtxtGraphScope2.Mask = "0000年00月"
        Me.mtxtGraphScope2.Name = "mtxtGraphScope2"
        Me.mtxtGraphScope2.Size = New System.Drawing.Size(80, FILTER_HEIGHT)
        Me.mtxtGraphScope2.TabIndex = 7
        Me.mtxtGraphScope2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'mtxtGraphScope1
        '
        Me.mtxtGraphScope1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.mtxtGraphScope1.Location = New System.Drawing.Point(16, 370)
        Me.mtxtGraphScope1.Mask = "0000年00月"
        Me.mtxtGraphScope1.Name = "mtxtGraphScope1"
        Me.mtxtGraphScope1.Size = New System.Drawing.Size(80, FILTER_HEIGHT)
        Me.mtxtGraphScope1.TabIndex = 6
        Me.mtxtGraphScope1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblGraphScope1
        '
        Me.lblGraphScope1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblGraphScope1.AutoSize = True
        Me.lblGraphScope1.Location = New System.Drawing.Point(16, 354)
        Me.lblGraphScope1.Name = "lblGraphScope1"
        Me.lblGraphScope1.Size = New System.Drawing.Size(63, 12)
        Me.lblGraphScope1.TabIndex = 26
        Me.lblGraphScope1.Text = "範囲（西暦)"
        '
        'lblGraphRecord1
        '
        Me.lblGraphRecord1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblGraphRecord1.AutoSize = True
        Me.lblGraphRecord1.Location = New System.Drawing.Point(16, 306)
        Me.lblGraphRecord1.Name = "lblGraphRecord1"
        Me.lblGraphRecord1.Size = New System.Drawing.Size(29, 12)
        Me.lblGraphRecord1.TabIndex = 25
        Me.lblGraphRecord1.Text = "記録"
        '
        'dgvGraphName
        '
        Me.dgvGraphName.CellMoveVertical = False
        Me.dgvGraphName.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGraphName.Location = New System.Drawing.Point(16, 128)
        Me.dgvGraphName.Name = "dgvGraphName"
        Me.dgvGraphName.RowTemplate.Height = 21
        Me.dgvGraphName.Size = New System.Drawing.Size(184, 80)
        Me.dgvGraphName.TabIndex = 3
        '
        'lblGraphName
        '
        Me.lblGraphName.AutoSize = True
        Me.lblGraphName.Location = New System.Drawing.Point(16, 112)
        Me.lblGraphName.Name = "lblGraphName"
        Me.lblGraphName.Size = New System.Drawing.Size(29, 12)
        Me.lblGraphName.TabIndex = 22
        Me.lblGraphName.Text = "氏名"
        '
        'cbGraphSex
        '
        Me.cbGraphSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGraphSex.FormattingEnabled = True
        Me.cbGraphSex.Location = New System.Drawing.Point(16, 80)
        Me.cbGraphSex.Name = "cbGraphSex"
        Me.cbGraphSex.Size = New System.Drawing.Size(184, 20)
        Me.cbGraphSex.TabIndex = 2
        '
        'lblGraphSex
        '
        Me.lblGraphSex.AutoSize = True
        Me.lblGraphSex.Location = New System.Drawing.Point(16, 64)
        Me.lblGraphSex.Name = "lblGraphSex"
        Me.lblGraphSex.Size = New System.Drawing.Size(29, 12)
        Me.lblGraphSex.TabIndex = 16
        Me.lblGraphSex.Text = "性別"
        '
        'cbGraphGroup
        '
        Me.cbGraphGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGraphGroup.FormattingEnabled = True
        Me.cbGraphGroup.Location = New System.Drawing.Point(16, 32)
        Me.cbGraphGroup.Name = "cbGraphGroup"
        Me.cbGraphGroup.Size = New System.Drawing.Size(184, 20)
        Me.cbGraphGroup.TabIndex = 1
        '
        'lblGraphGroup
        '
        Me.lblGraphGroup.AutoSize = True
        Me.lblGraphGroup.Location = New System.Drawing.Point(16, 16)
        Me.lblGraphGroup.Name = "lblGraphGroup"
        Me.lblGraphGroup.Size = New System.Drawing.Size(43, 12)
        Me.lblGraphGroup.TabIndex = 14
        Me.lblGraphGroup.Text = "グループ"
        '
        'pnlEvent
        '
        Me.pnlEvent.Controls.Add(Me.dgvEvent)
        Me.pnlEvent.Controls.Add(Me.pnlEventView)
        Me.pnlEvent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEvent.Location = New System.Drawing.Point(0, 30)
        Me.pnlEvent.Name = "pnlEvent"
        Me.pnlEvent.Size = New System.Drawing.Size(751, 399)
        Me.pnlEvent.TabIndex = 22
        '
        'dgvEvent
        '
        Me.dgvEvent.CellMoveVertical = False
        Me.dgvEvent.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEvent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvEvent.Location = New System.Drawing.Point(168, 0)
        Me.dgvEvent.Name = "dgvEvent"
        Me.dgvEvent.RowTemplate.Height = 21
        Me.dgvEvent.Size = New System.Drawing.Size(583, 399)
        Me.dgvEvent.TabIndex = 9
        '
        'pnlEventView
        '
        Me.pnlEventView.Controls.Add(Me.dtpEventDateScope2)
        Me.pnlEventView.Controls.Add(Me.dtpEventDateScope1)
        Me.pnlEventView.Controls.Add(Me.lblEventDateScope2)
        Me.pnlEventView.Controls.Add(Me.lblEventDateScope1)
        Me.pnlEventView.Controls.Add(Me.dtpEventBirthScope2)
        Me.pnlEventView.Controls.Add(Me.dtpEventBirthScope1)
        Me.pnlEventView.Controls.Add(Me.lblEventBirthScope2)
        Me.pnlEventView.Controls.Add(Me.lblEventBirthScope1)
        Me.pnlEventView.Controls.Add(Me.clbEventGroup)
        Me.pnlEventView.Controls.Add(Me.cbEventSex)
        Me.pnlEventView.Controls.Add(Me.lblEventSex)
        Me.pnlEventView.Controls.Add(Me.cbEventEvent)
        Me.pnlEventView.Controls.Add(Me.lblEventEvent)
        Me.pnlEventView.Controls.Add(Me.lblEventGroup)
        Me.pnlEventView.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlEventView.Location = New System.Drawing.Point(0, 0)
        Me.pnlEventView.Name = "pnlEventView"
        Me.pnlEventView.Size = New System.Drawing.Size(168, 399)
        Me.pnlEventView.TabIndex = 2
        '
        'dtpEventDateScope2
        '
        Me.dtpEventDateScope2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpEventDateScope2.Location = New System.Drawing.Point(40, 370)
        Me.dtpEventDateScope2.Name = "dtpEventDateScope2"
        Me.dtpEventDateScope2.Size = New System.Drawing.Size(112, FILTER_HEIGHT)
        Me.dtpEventDateScope2.TabIndex = 8
        '
        'dtpEventDateScope1
        '
        Me.dtpEventDateScope1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpEventDateScope1.Location = New System.Drawing.Point(16, 346)
        Me.dtpEventDateScope1.Name = "dtpEventDateScope1"
        Me.dtpEventDateScope1.Size = New System.Drawing.Size(112, FILTER_HEIGHT)
        Me.dtpEventDateScope1.TabIndex = 7
        '
        'lblEventDateScope2
        '
        Me.lblEventDateScope2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEventDateScope2.AutoSize = True
        Me.lblEventDateScope2.Location = New System.Drawing.Point(16, 374)
        Me.lblEventDateScope2.Name = "lblEventDateScope2"
        Me.lblEventDateScope2.Size = New System.Drawing.Size(17, 12)
        Me.lblEventDateScope2.TabIndex = 32
        Me.lblEventDateScope2.Text = "～"
        '
        'lblEventDateScope1
        '
        Me.lblEventDateScope1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEventDateScope1.AutoSize = True
        Me.lblEventDateScope1.Location = New System.Drawing.Point(16, 330)
        Me.lblEventDateScope1.Name = "lblEventDateScope1"
        Me.lblEventDateScope1.Size = New System.Drawing.Size(61, 12)
        Me.lblEventDateScope1.TabIndex = 31
        Me.lblEventDateScope1.Text = "範囲(日付)"
        '
        'dtpEventBirthScope2
        '
        Me.dtpEventBirthScope2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpEventBirthScope2.Location = New System.Drawing.Point(40, 298)
        Me.dtpEventBirthScope2.Name = "dtpEventBirthScope2"
        Me.dtpEventBirthScope2.Size = New System.Drawing.Size(112, FILTER_HEIGHT)
        Me.dtpEventBirthScope2.TabIndex = 6
        '
        'dtpEventBirthScope1
        '
        Me.dtpEventBirthScope1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dtpEventBirthScope1.Location = New System.Drawing.Point(16, 274)
        Me.dtpEventBirthScope1.Name = "dtpEventBirthScope1"
        Me.dtpEventBirthScope1.Size = New System.Drawing.Size(112, FILTER_HEIGHT)
        Me.dtpEventBirthScope1.TabIndex = 5
        '
        'lblEventBirthScope2
        '
        Me.lblEventBirthScope2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEventBirthScope2.AutoSize = True
        Me.lblEventBirthScope2.Location = New System.Drawing.Point(16, 302)
        Me.lblEventBirthScope2.Name = "lblEventBirthScope2"
        Me.lblEventBirthScope2.Size = New System.Drawing.Size(17, 12)
        Me.lblEventBirthScope2.TabIndex = 28
        Me.lblEventBirthScope2.Text = "～"
        '
        'lblEventBirthScope1
        '
        Me.lblEventBirthScope1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEventBirthScope1.AutoSize = True
        Me.lblEventBirthScope1.Location = New System.Drawing.Point(16, 258)
        Me.lblEventBirthScope1.Name = "lblEventBirthScope1"
        Me.lblEventBirthScope1.Size = New System.Drawing.Size(85, 12)
        Me.lblEventBirthScope1.TabIndex = 19
        Me.lblEventBirthScope1.Text = "範囲(生年月日)"
        '
        'clbEventGroup
        '
        Me.clbEventGroup.FormattingEnabled = True
        Me.clbEventGroup.Location = New System.Drawing.Point(16, 128)
        Me.clbEventGroup.Name = "clbEventGroup"
        Me.clbEventGroup.Size = New System.Drawing.Size(FILTER_WIDTH, 46)
        Me.clbEventGroup.TabIndex = 3
        '
        'cbEventSex
        '
        Me.cbEventSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEventSex.FormattingEnabled = True
        Me.cbEventSex.Location = New System.Drawing.Point(16, 80)
        Me.cbEventSex.Name = "cbEventSex"
        Me.cbEventSex.Size = New System.Drawing.Size(FILTER_WIDTH, 20)
        Me.cbEventSex.TabIndex = 2
        '
        'lblEventSex
        '
        Me.lblEventSex.AutoSize = True
        Me.lblEventSex.Location = New System.Drawing.Point(16, 64)
        Me.lblEventSex.Name = "lblEventSex"
        Me.lblEventSex.Size = New System.Drawing.Size(29, 12)
        Me.lblEventSex.TabIndex = 14
        Me.lblEventSex.Text = "性別"
        '
        'cbEventEvent
        '
        Me.cbEventEvent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEventEvent.FormattingEnabled = True
        Me.cbEventEvent.Location = New System.Drawing.Point(16, 32)
        Me.cbEventEvent.Name = "cbEventEvent"
        Me.cbEventEvent.Size = New System.Drawing.Size(FILTER_WIDTH, 20)
        Me.cbEventEvent.TabIndex = 1
        '
        'lblEventEvent
        '
        Me.lblEventEvent.AutoSize = True
        Me.lblEventEvent.Location = New System.Drawing.Point(16, 16)
        Me.lblEventEvent.Name = "lblEventEvent"
        Me.lblEventEvent.Size = New System.Drawing.Size(29, 12)
        Me.lblEventEvent.TabIndex = 11
        Me.lblEventEvent.Text = "競技"
        '
        'lblEventGroup
        '
        Me.lblEventGroup.AutoSize = True
        Me.lblEventGroup.Location = New System.Drawing.Point(16, 112)
        Me.lblEventGroup.Name = "lblEventGroup"
        Me.lblEventGroup.Size = New System.Drawing.Size(43, 12)
        Me.lblEventGroup.TabIndex = 4
        Me.lblEventGroup.Text = "グループ"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(751, 451)
        Me.Controls.Add(Me.pnlGraph)
        Me.Controls.Add(Me.pnlEvent)
        Me.Controls.Add(Me.pnlRace)
        Me.Controls.Add(Me.pnlIndivisual)
        Me.Controls.Add(Me.pnlBesttime)
        Me.Controls.Add(Me.pnlDatabase)
        Me.Controls.Add(Me.msMenu)
        Me.Controls.Add(Me.ssStatus)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "BESTTIME MASTER for TRACK"
        Me.msMenu.ResumeLayout(False)
        Me.msMenu.PerformLayout()
        Me.ssStatus.ResumeLayout(False)
        Me.ssStatus.PerformLayout()
        Me.pnlIndivisual.ResumeLayout(False)
        Me.scIndivisualView1.Panel1.ResumeLayout(False)
        Me.scIndivisualView1.Panel2.ResumeLayout(False)
        Me.scIndivisualView1.ResumeLayout(False)
        CType(Me.dgvIndivisual, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvIndivisualLap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlIndivisualDetail.ResumeLayout(False)
        Me.pnlIndivisualDetail.PerformLayout()
        Me.pnlIndivisualView.ResumeLayout(False)
        Me.pnlIndivisualView.PerformLayout()
        Me.cmsMenu.ResumeLayout(False)
        Me.pnlRace.ResumeLayout(False)
        Me.scRaceView1.Panel1.ResumeLayout(False)
        Me.scRaceView1.Panel2.ResumeLayout(False)
        Me.scRaceView1.ResumeLayout(False)
        CType(Me.dgvRace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvRaceLap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRaceDetail.ResumeLayout(False)
        Me.pnlRaceDetail.PerformLayout()
        Me.pnlRaceView.ResumeLayout(False)
        Me.pnlRaceView.PerformLayout()
        Me.pnlBesttime.ResumeLayout(False)
        Me.scBesttimeView1.Panel1.ResumeLayout(False)
        Me.scBesttimeView1.Panel2.ResumeLayout(False)
        Me.scBesttimeView1.ResumeLayout(False)
        CType(Me.dgvBesttime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvBesttimeLap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBesttimeView.ResumeLayout(False)
        Me.pnlBesttimeView.PerformLayout()
        Me.pnlDatabase.ResumeLayout(False)
        Me.scDatabase.Panel1.ResumeLayout(False)
        Me.scDatabase.Panel2.ResumeLayout(False)
        Me.scDatabase.ResumeLayout(False)
        CType(Me.dgvDatabase, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvDatabaseView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDatabaseView.ResumeLayout(False)
        Me.pnlDatabaseView.PerformLayout()
        Me.pnlGraph.ResumeLayout(False)
        CType(Me.picGraphView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGraphView.ResumeLayout(False)
        Me.pnlGraphView.PerformLayout()
        CType(Me.dgvGraphName, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEvent.ResumeLayout(False)
        CType(Me.dgvEvent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEventView.ResumeLayout(False)
        Me.pnlEventView.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
