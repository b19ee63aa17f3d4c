Partial Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents chkStepOpt1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblStepOpt As System.Windows.Forms.Label
    Friend WithEvents fraStep2 As System.Windows.Forms.GroupBox
    Friend WithEvents tmrProgress As System.Windows.Forms.Timer
    Friend WithEvents imgProgress As System.Windows.Forms.ImageList
    Friend WithEvents imgToolbar As System.Windows.Forms.ImageList
    Friend WithEvents txtCycleName As System.Windows.Forms.TextBox
    Friend WithEvents stbMain As System.Windows.Forms.StatusStrip
    Friend WithEvents tbrMain_Print As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbrMain_Help As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbrMain As System.Windows.Forms.ToolStrip
    Friend WithEvents lblNoOpen As System.Windows.Forms.Label
    Friend WithEvents mnuCycle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVar As System.Windows.Forms.ToolStripMenuItem
End Class
