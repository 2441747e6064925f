Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents msMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents miFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmiPrintSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmiExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tscbSelectView As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ssStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents pnlIndivisual As System.Windows.Forms.Panel
    Friend WithEvents pnlIndivisualView As System.Windows.Forms.Panel
    Friend WithEvents lbIndivisualName As System.Windows.Forms.ListBox
    Friend WithEvents lblIndivisualName As System.Windows.Forms.Label
    Friend WithEvents cbIndivisualSex As System.Windows.Forms.ComboBox
    Friend WithEvents lblIndivisualSex As System.Windows.Forms.Label
    Friend WithEvents cbIndivisualGroup As System.Windows.Forms.ComboBox
    Friend WithEvents lblIndivisualGroup As System.Windows.Forms.Label
    Friend WithEvents pnlRace As System.Windows.Forms.Panel
    Friend WithEvents pnlBesttime As System.Windows.Forms.Panel
    Friend WithEvents pnlBesttimeView As System.Windows.Forms.Panel
    Friend WithEvents cbBesttimeSex As System.Windows.Forms.ComboBox
    Friend WithEvents lblBesttimeSex As System.Windows.Forms.Label
    Friend WithEvents lblBesttimeGroup As System.Windows.Forms.Label
    Friend WithEvents scBesttimeView1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvBesttime As DataGridViewEX
    Friend WithEvents dgvBesttimeLap As DataGridViewEX
    Friend WithEvents pnlRaceView As System.Windows.Forms.Panel
    Friend WithEvents lbRaceName As System.Windows.Forms.ListBox
    Friend WithEvents cbRaceSex As System.Windows.Forms.ComboBox
    Friend WithEvents lblRaceSex As System.Windows.Forms.Label
    Friend WithEvents lblRaceName As System.Windows.Forms.Label
    Friend WithEvents clbBesttimeGroup As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsHideColumn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlDatabase As System.Windows.Forms.Panel
    Friend WithEvents pnlDatabaseView As System.Windows.Forms.Panel
    Friend WithEvents dgvDatabase As BESTTIME_MASTER_for_TRACK.DataGridViewEX

End Class
