Partial Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents grpMenu As System.Windows.Forms.GroupBox
    Friend WithEvents ContextCycle As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenerate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuActivate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteCycle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextStep As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuControl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuManipulated As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInteractions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOther As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddStep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteStep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextVar As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddVariables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteVariables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextPrintI As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuInteractionsPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grdInteraction As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents grdManip As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents ContextMani As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddVar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteVar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyVar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPasteVar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrintVar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyVariables As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPasteVariables As System.Windows.Forms.ToolStripMenuItem

    'toolbar
    Friend WithEvents tbrMain_Cycle As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents MIOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MINew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MIGenerate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MIActivate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MIDeleteCycle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbrMain_Step As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents MIControl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MIManipulated As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MIInteractions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MIOther As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MIAddStep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MIDeleteStep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbrMain_Variables As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents MIAddVariables As System.Windows.Forms.ToolStripMenuItem

End Class
