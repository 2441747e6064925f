Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents mtxtGraphRecord2 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents lblGraphRecord2 As System.Windows.Forms.Label
    Friend WithEvents mtxtGraphRecord1 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents tsProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents pnlEvent As System.Windows.Forms.Panel
    Friend WithEvents dgvEvent As BESTTIME_MASTER_for_TRACK.DataGridViewEX
    Friend WithEvents pnlEventView As System.Windows.Forms.Panel
    Friend WithEvents cbEventEvent As System.Windows.Forms.ComboBox
    Friend WithEvents lblEventEvent As System.Windows.Forms.Label
    Friend WithEvents lblEventGroup As System.Windows.Forms.Label
    Friend WithEvents clbEventGroup As System.Windows.Forms.CheckedListBox
    Friend WithEvents cbEventSex As System.Windows.Forms.ComboBox
    Friend WithEvents lblEventSex As System.Windows.Forms.Label
    Friend WithEvents lblEventBirthScope2 As System.Windows.Forms.Label
    Friend WithEvents lblEventBirthScope1 As System.Windows.Forms.Label
    Friend WithEvents dtpEventBirthScope2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEventBirthScope1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEventDateScope2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEventDateScope1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblEventDateScope2 As System.Windows.Forms.Label
    Friend WithEvents lblEventDateScope1 As System.Windows.Forms.Label
    Friend WithEvents dtpBesttimeScope2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpBesttimeScope1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblBesttimeScope2 As System.Windows.Forms.Label
    Friend WithEvents lblBesttimeScope1 As System.Windows.Forms.Label
    Friend WithEvents dtpIndivisualScope2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpIndivisualScope1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblIndivisualScope2 As System.Windows.Forms.Label
    Friend WithEvents lblIndivisualScope1 As System.Windows.Forms.Label
    Friend WithEvents dtpRaceScope2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpRaceScope1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RaceScope2 As System.Windows.Forms.Label
    Friend WithEvents lblRaceScope1 As System.Windows.Forms.Label
    Friend WithEvents cmsRowDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmsDataMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents gbDatabaseFilter As System.Windows.Forms.GroupBox
    Friend WithEvents dgvRaceLap As BESTTIME_MASTER_for_TRACK.DataGridViewEX
End Class
