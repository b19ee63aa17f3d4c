Partial Class CycleOrganizer
	Inherits System.Windows.Forms.UserControl

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CycleOrganizer))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraStep1 = New System.Windows.Forms.GroupBox
        Me.ContextMani = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddVar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteVar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuManiSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCopyVar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPasteVar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuManiSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuPrintVar = New System.Windows.Forms.ToolStripMenuItem
        Me.grdManip = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.fraCycle0 = New System.Windows.Forms.GroupBox
        Me.chkCycleOption_4 = New System.Windows.Forms.CheckBox
        Me.cboCycleOption = New System.Windows.Forms.ComboBox
        Me.chkCycleOption_3 = New System.Windows.Forms.CheckBox
        Me.chkCycleOption_2 = New System.Windows.Forms.CheckBox
        Me.txtCycleOption_3 = New System.Windows.Forms.TextBox
        Me.chkCycleOption_1 = New System.Windows.Forms.CheckBox
        Me.chkCycleOption_0 = New System.Windows.Forms.CheckBox
        Me.txtCycleOption_2 = New System.Windows.Forms.TextBox
        Me.txtCycleOption_1 = New System.Windows.Forms.TextBox
        Me.txtCycleOption_0 = New System.Windows.Forms.TextBox
        Me.lblNextCycle_4 = New System.Windows.Forms.Label
        Me.lblCycleOption_3 = New System.Windows.Forms.Label
        Me.lblCycleOption_2 = New System.Windows.Forms.Label
        Me.lblCycleOption_1 = New System.Windows.Forms.Label
        Me.lblCycleOption_0 = New System.Windows.Forms.Label
        Me.fraCycle1 = New System.Windows.Forms.GroupBox
        Me.grdInteraction = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.fraStep0 = New System.Windows.Forms.GroupBox
        Me.txtTimeNodes = New System.Windows.Forms.TextBox
        Me.cboStepDepend = New System.Windows.Forms.ComboBox
        Me.optStepControl_4 = New System.Windows.Forms.RadioButton
        Me.cboStepMonComp = New System.Windows.Forms.ComboBox
        Me.cboStepMonVar = New System.Windows.Forms.ComboBox
        Me.txtStepExp = New System.Windows.Forms.TextBox
        Me.cboStepCompVar = New System.Windows.Forms.ComboBox
        Me.txtStepMonVarVal = New System.Windows.Forms.TextBox
        Me.cboStepMonVarUOM = New System.Windows.Forms.ComboBox
        Me.cboStepTimeUOM = New System.Windows.Forms.ComboBox
        Me.txtStepTime = New System.Windows.Forms.TextBox
        Me.optStepControl_3 = New System.Windows.Forms.RadioButton
        Me.optStepControl_2 = New System.Windows.Forms.RadioButton
        Me.optStepControl_1 = New System.Windows.Forms.RadioButton
        Me.optStepControl_0 = New System.Windows.Forms.RadioButton
        Me.txtStepName = New System.Windows.Forms.TextBox
        Me.lblTimeNodes = New System.Windows.Forms.Label
        Me.lblCSS = New System.Windows.Forms.Label
        Me.lblRefInt = New System.Windows.Forms.Label
        Me.lblOther = New System.Windows.Forms.Label
        Me.lblEvent = New System.Windows.Forms.Label
        Me.lblStepName = New System.Windows.Forms.Label
        Me.fraStep2 = New System.Windows.Forms.GroupBox
        Me.chkStepOpt2 = New System.Windows.Forms.CheckBox
        Me.txtStepOpt = New System.Windows.Forms.TextBox
        Me.chkStepOpt1 = New System.Windows.Forms.CheckBox
        Me.lblStepOpt = New System.Windows.Forms.Label
        Me.tmrProgress = New System.Windows.Forms.Timer(Me.components)
        Me.imgProgress = New System.Windows.Forms.ImageList(Me.components)
        Me.imgToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.txtCycleName = New System.Windows.Forms.TextBox
        Me.ContextStep = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuControl = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuManipulated = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuInteractions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOther = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAddStep = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteStep = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextCycle = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuGenerate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuActivate = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteCycle = New System.Windows.Forms.ToolStripMenuItem
        Me.stbMain = New System.Windows.Forms.StatusStrip
        Me.stbMain_Status = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbMain_Active = New System.Windows.Forms.ToolStripStatusLabel
        Me.stbMain_Progress = New System.Windows.Forms.ToolStripProgressBar
        Me.tbrMain = New System.Windows.Forms.ToolStrip
        Me.tbrMain_Cycle = New System.Windows.Forms.ToolStripSplitButton
        Me.MIOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.MINew = New System.Windows.Forms.ToolStripMenuItem
        Me.MIGenerate = New System.Windows.Forms.ToolStripMenuItem
        Me.MIActivate = New System.Windows.Forms.ToolStripMenuItem
        Me.MIDeleteCycle = New System.Windows.Forms.ToolStripMenuItem
        Me.tbrMain_Step = New System.Windows.Forms.ToolStripSplitButton
        Me.MIControl = New System.Windows.Forms.ToolStripMenuItem
        Me.MIManipulated = New System.Windows.Forms.ToolStripMenuItem
        Me.MIInteractions = New System.Windows.Forms.ToolStripMenuItem
        Me.MIOther = New System.Windows.Forms.ToolStripMenuItem
        Me.MIAddStep = New System.Windows.Forms.ToolStripMenuItem
        Me.MIDeleteStep = New System.Windows.Forms.ToolStripMenuItem
        Me.tbrMain_Variables = New System.Windows.Forms.ToolStripSplitButton
        Me.MIAddVariables = New System.Windows.Forms.ToolStripMenuItem
        Me.MIDeleteVariables = New System.Windows.Forms.ToolStripMenuItem
        Me.tbrMain_Print = New System.Windows.Forms.ToolStripButton
        Me.tbrMain_Help = New System.Windows.Forms.ToolStripButton
        Me.lblNoOpen = New System.Windows.Forms.Label
        Me.mnuCycle = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStep = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuVar = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextVar = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddVariables = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteVariables = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyVariables = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPasteVariables = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextPrintI = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuInteractionsPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.grpCycle = New System.Windows.Forms.GroupBox
        Me.pnlStep = New System.Windows.Forms.Panel
        Me.tbsSteps = New System.Windows.Forms.TabControl
        Me.grpMenu = New System.Windows.Forms.GroupBox
        Me.tbsCycles = New System.Windows.Forms.TabControl
        Me.pnlCycle = New System.Windows.Forms.Panel
        Me.fraStep1.SuspendLayout()
        Me.ContextMani.SuspendLayout()
        CType(Me.grdManip, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraCycle0.SuspendLayout()
        Me.fraCycle1.SuspendLayout()
        CType(Me.grdInteraction, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraStep0.SuspendLayout()
        Me.fraStep2.SuspendLayout()
        Me.ContextStep.SuspendLayout()
        Me.ContextCycle.SuspendLayout()
        Me.stbMain.SuspendLayout()
        Me.tbrMain.SuspendLayout()
        Me.ContextVar.SuspendLayout()
        Me.ContextPrintI.SuspendLayout()
        Me.grpCycle.SuspendLayout()
        Me.pnlStep.SuspendLayout()
        Me.grpMenu.SuspendLayout()
        Me.pnlCycle.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraStep1
        '
        Me.fraStep1.BackColor = System.Drawing.SystemColors.Control
        Me.fraStep1.ContextMenuStrip = Me.ContextMani
        Me.fraStep1.Controls.Add(Me.grdManip)
        Me.fraStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraStep1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep1.Location = New System.Drawing.Point(0, 25)
        Me.fraStep1.Name = "fraStep1"
        Me.fraStep1.Padding = New System.Windows.Forms.Padding(0)
        Me.fraStep1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStep1.Size = New System.Drawing.Size(451, 257)
        Me.fraStep1.TabIndex = 5
        Me.fraStep1.TabStop = False
        Me.fraStep1.Text = "Manipulated Variables"
        Me.fraStep1.Visible = False
        '
        'ContextMani
        '
        Me.ContextMani.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddVar, Me.mnuDeleteVar, Me.mnuManiSep1, Me.mnuCopyVar, Me.mnuPasteVar, Me.mnuManiSep2, Me.mnuPrintVar})
        Me.ContextMani.Name = "ContextMani"
        Me.ContextMani.Size = New System.Drawing.Size(106, 126)
        '
        'mnuAddVar
        '
        Me.mnuAddVar.Name = "mnuAddVar"
        Me.mnuAddVar.Size = New System.Drawing.Size(105, 22)
        Me.mnuAddVar.Tag = "AddVariables"
        Me.mnuAddVar.Text = "Add"
        '
        'mnuDeleteVar
        '
        Me.mnuDeleteVar.Name = "mnuDeleteVar"
        Me.mnuDeleteVar.Size = New System.Drawing.Size(105, 22)
        Me.mnuDeleteVar.Tag = "DeleteVariables"
        Me.mnuDeleteVar.Text = "Delete"
        '
        'mnuManiSep1
        '
        Me.mnuManiSep1.Name = "mnuManiSep1"
        Me.mnuManiSep1.Size = New System.Drawing.Size(102, 6)
        '
        'mnuCopyVar
        '
        Me.mnuCopyVar.Name = "mnuCopyVar"
        Me.mnuCopyVar.Size = New System.Drawing.Size(105, 22)
        Me.mnuCopyVar.Text = "Copy"
        '
        'mnuPasteVar
        '
        Me.mnuPasteVar.Name = "mnuPasteVar"
        Me.mnuPasteVar.Size = New System.Drawing.Size(105, 22)
        Me.mnuPasteVar.Text = "Paste"
        '
        'mnuManiSep2
        '
        Me.mnuManiSep2.Name = "mnuManiSep2"
        Me.mnuManiSep2.Size = New System.Drawing.Size(102, 6)
        '
        'mnuPrintVar
        '
        Me.mnuPrintVar.Name = "mnuPrintVar"
        Me.mnuPrintVar.Size = New System.Drawing.Size(105, 22)
        Me.mnuPrintVar.Text = "Print"
        '
        'grdManip
        '
        Me.grdManip.AllowDrop = True
        Me.grdManip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdManip.Location = New System.Drawing.Point(0, 13)
        Me.grdManip.Name = "grdManip"
        Me.grdManip.Size = New System.Drawing.Size(451, 244)
        Me.grdManip.TabIndex = 9
        '
        'fraCycle0
        '
        Me.fraCycle0.BackColor = System.Drawing.SystemColors.Control
        Me.fraCycle0.Controls.Add(Me.chkCycleOption_4)
        Me.fraCycle0.Controls.Add(Me.cboCycleOption)
        Me.fraCycle0.Controls.Add(Me.chkCycleOption_3)
        Me.fraCycle0.Controls.Add(Me.chkCycleOption_2)
        Me.fraCycle0.Controls.Add(Me.txtCycleOption_3)
        Me.fraCycle0.Controls.Add(Me.chkCycleOption_1)
        Me.fraCycle0.Controls.Add(Me.chkCycleOption_0)
        Me.fraCycle0.Controls.Add(Me.txtCycleOption_2)
        Me.fraCycle0.Controls.Add(Me.txtCycleOption_1)
        Me.fraCycle0.Controls.Add(Me.txtCycleOption_0)
        Me.fraCycle0.Controls.Add(Me.lblNextCycle_4)
        Me.fraCycle0.Controls.Add(Me.lblCycleOption_3)
        Me.fraCycle0.Controls.Add(Me.lblCycleOption_2)
        Me.fraCycle0.Controls.Add(Me.lblCycleOption_1)
        Me.fraCycle0.Controls.Add(Me.lblCycleOption_0)
        Me.fraCycle0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraCycle0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCycle0.Location = New System.Drawing.Point(3, 36)
        Me.fraCycle0.Name = "fraCycle0"
        Me.fraCycle0.Padding = New System.Windows.Forms.Padding(0)
        Me.fraCycle0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCycle0.Size = New System.Drawing.Size(451, 282)
        Me.fraCycle0.TabIndex = 30
        Me.fraCycle0.TabStop = False
        Me.fraCycle0.Text = "Options"
        Me.fraCycle0.Visible = False
        '
        'chkCycleOption_4
        '
        Me.chkCycleOption_4.BackColor = System.Drawing.SystemColors.Control
        Me.chkCycleOption_4.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCycleOption_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCycleOption_4.Location = New System.Drawing.Point(16, 207)
        Me.chkCycleOption_4.Name = "chkCycleOption_4"
        Me.chkCycleOption_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCycleOption_4.Size = New System.Drawing.Size(165, 17)
        Me.chkCycleOption_4.TabIndex = 58
        Me.chkCycleOption_4.Text = "Is starting cycle"
        Me.chkCycleOption_4.UseVisualStyleBackColor = False
        '
        'cboCycleOption
        '
        Me.cboCycleOption.BackColor = System.Drawing.SystemColors.Window
        Me.cboCycleOption.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboCycleOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCycleOption.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboCycleOption.Location = New System.Drawing.Point(108, 183)
        Me.cboCycleOption.Name = "cboCycleOption"
        Me.cboCycleOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboCycleOption.Size = New System.Drawing.Size(73, 21)
        Me.cboCycleOption.TabIndex = 57
        '
        'chkCycleOption_3
        '
        Me.chkCycleOption_3.BackColor = System.Drawing.SystemColors.Control
        Me.chkCycleOption_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCycleOption_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCycleOption_3.Location = New System.Drawing.Point(16, 160)
        Me.chkCycleOption_3.Name = "chkCycleOption_3"
        Me.chkCycleOption_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCycleOption_3.Size = New System.Drawing.Size(165, 17)
        Me.chkCycleOption_3.TabIndex = 55
        Me.chkCycleOption_3.Text = "Controls reporting"
        Me.chkCycleOption_3.UseVisualStyleBackColor = False
        '
        'chkCycleOption_2
        '
        Me.chkCycleOption_2.BackColor = System.Drawing.SystemColors.Control
        Me.chkCycleOption_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCycleOption_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCycleOption_2.Location = New System.Drawing.Point(16, 228)
        Me.chkCycleOption_2.Name = "chkCycleOption_2"
        Me.chkCycleOption_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCycleOption_2.Size = New System.Drawing.Size(165, 17)
        Me.chkCycleOption_2.TabIndex = 54
        Me.chkCycleOption_2.Text = "Cyclic Steady-State mode"
        Me.chkCycleOption_2.UseVisualStyleBackColor = False
        '
        'txtCycleOption_3
        '
        Me.txtCycleOption_3.AcceptsReturn = True
        Me.txtCycleOption_3.BackColor = System.Drawing.SystemColors.Window
        Me.txtCycleOption_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCycleOption_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCycleOption_3.Location = New System.Drawing.Point(108, 136)
        Me.txtCycleOption_3.MaxLength = 0
        Me.txtCycleOption_3.Name = "txtCycleOption_3"
        Me.txtCycleOption_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCycleOption_3.Size = New System.Drawing.Size(73, 20)
        Me.txtCycleOption_3.TabIndex = 47
        Me.txtCycleOption_3.Text = "1e-5"
        Me.txtCycleOption_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkCycleOption_1
        '
        Me.chkCycleOption_1.BackColor = System.Drawing.SystemColors.Control
        Me.chkCycleOption_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCycleOption_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCycleOption_1.Location = New System.Drawing.Point(16, 116)
        Me.chkCycleOption_1.Name = "chkCycleOption_1"
        Me.chkCycleOption_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCycleOption_1.Size = New System.Drawing.Size(165, 17)
        Me.chkCycleOption_1.TabIndex = 46
        Me.chkCycleOption_1.Text = "Cyclic steady state testing"
        Me.chkCycleOption_1.UseVisualStyleBackColor = False
        '
        'chkCycleOption_0
        '
        Me.chkCycleOption_0.BackColor = System.Drawing.SystemColors.Control
        Me.chkCycleOption_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCycleOption_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCycleOption_0.Location = New System.Drawing.Point(16, 96)
        Me.chkCycleOption_0.Name = "chkCycleOption_0"
        Me.chkCycleOption_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCycleOption_0.Size = New System.Drawing.Size(173, 17)
        Me.chkCycleOption_0.TabIndex = 40
        Me.chkCycleOption_0.Text = "Take snapshot at end of cycle"
        Me.chkCycleOption_0.UseVisualStyleBackColor = False
        '
        'txtCycleOption_2
        '
        Me.txtCycleOption_2.AcceptsReturn = True
        Me.txtCycleOption_2.BackColor = System.Drawing.SystemColors.Window
        Me.txtCycleOption_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCycleOption_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCycleOption_2.Location = New System.Drawing.Point(108, 68)
        Me.txtCycleOption_2.MaxLength = 0
        Me.txtCycleOption_2.Name = "txtCycleOption_2"
        Me.txtCycleOption_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCycleOption_2.Size = New System.Drawing.Size(73, 20)
        Me.txtCycleOption_2.TabIndex = 39
        Me.txtCycleOption_2.Text = "1"
        Me.txtCycleOption_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCycleOption_1
        '
        Me.txtCycleOption_1.AcceptsReturn = True
        Me.txtCycleOption_1.BackColor = System.Drawing.SystemColors.Window
        Me.txtCycleOption_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCycleOption_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCycleOption_1.Location = New System.Drawing.Point(108, 44)
        Me.txtCycleOption_1.MaxLength = 0
        Me.txtCycleOption_1.Name = "txtCycleOption_1"
        Me.txtCycleOption_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCycleOption_1.Size = New System.Drawing.Size(73, 20)
        Me.txtCycleOption_1.TabIndex = 38
        Me.txtCycleOption_1.Text = "1"
        Me.txtCycleOption_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCycleOption_0
        '
        Me.txtCycleOption_0.AcceptsReturn = True
        Me.txtCycleOption_0.BackColor = System.Drawing.SystemColors.Window
        Me.txtCycleOption_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCycleOption_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCycleOption_0.Location = New System.Drawing.Point(108, 17)
        Me.txtCycleOption_0.MaxLength = 0
        Me.txtCycleOption_0.Name = "txtCycleOption_0"
        Me.txtCycleOption_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCycleOption_0.Size = New System.Drawing.Size(73, 20)
        Me.txtCycleOption_0.TabIndex = 37
        Me.txtCycleOption_0.Text = "1"
        Me.txtCycleOption_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblNextCycle_4
        '
        Me.lblNextCycle_4.BackColor = System.Drawing.SystemColors.Control
        Me.lblNextCycle_4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNextCycle_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNextCycle_4.Location = New System.Drawing.Point(12, 187)
        Me.lblNextCycle_4.Name = "lblNextCycle_4"
        Me.lblNextCycle_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNextCycle_4.Size = New System.Drawing.Size(89, 13)
        Me.lblNextCycle_4.TabIndex = 56
        Me.lblNextCycle_4.Text = "Following cycle"
        '
        'lblCycleOption_3
        '
        Me.lblCycleOption_3.BackColor = System.Drawing.SystemColors.Control
        Me.lblCycleOption_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCycleOption_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCycleOption_3.Location = New System.Drawing.Point(12, 139)
        Me.lblCycleOption_3.Name = "lblCycleOption_3"
        Me.lblCycleOption_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCycleOption_3.Size = New System.Drawing.Size(89, 13)
        Me.lblCycleOption_3.TabIndex = 48
        Me.lblCycleOption_3.Text = "Test tolerance"
        '
        'lblCycleOption_2
        '
        Me.lblCycleOption_2.BackColor = System.Drawing.SystemColors.Control
        Me.lblCycleOption_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCycleOption_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCycleOption_2.Location = New System.Drawing.Point(12, 71)
        Me.lblCycleOption_2.Name = "lblCycleOption_2"
        Me.lblCycleOption_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCycleOption_2.Size = New System.Drawing.Size(103, 13)
        Me.lblCycleOption_2.TabIndex = 36
        Me.lblCycleOption_2.Text = "Record frequency"
        '
        'lblCycleOption_1
        '
        Me.lblCycleOption_1.BackColor = System.Drawing.SystemColors.Control
        Me.lblCycleOption_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCycleOption_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCycleOption_1.Location = New System.Drawing.Point(12, 47)
        Me.lblCycleOption_1.Name = "lblCycleOption_1"
        Me.lblCycleOption_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCycleOption_1.Size = New System.Drawing.Size(89, 13)
        Me.lblCycleOption_1.TabIndex = 35
        Me.lblCycleOption_1.Text = "Record initial"
        '
        'lblCycleOption_0
        '
        Me.lblCycleOption_0.BackColor = System.Drawing.SystemColors.Control
        Me.lblCycleOption_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCycleOption_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCycleOption_0.Location = New System.Drawing.Point(12, 20)
        Me.lblCycleOption_0.Name = "lblCycleOption_0"
        Me.lblCycleOption_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCycleOption_0.Size = New System.Drawing.Size(89, 13)
        Me.lblCycleOption_0.TabIndex = 34
        Me.lblCycleOption_0.Text = "Maximum cycles"
        '
        'fraCycle1
        '
        Me.fraCycle1.BackColor = System.Drawing.SystemColors.Control
        Me.fraCycle1.Controls.Add(Me.grdInteraction)
        Me.fraCycle1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraCycle1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCycle1.Location = New System.Drawing.Point(3, 36)
        Me.fraCycle1.Name = "fraCycle1"
        Me.fraCycle1.Padding = New System.Windows.Forms.Padding(0)
        Me.fraCycle1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCycle1.Size = New System.Drawing.Size(451, 282)
        Me.fraCycle1.TabIndex = 31
        Me.fraCycle1.TabStop = False
        Me.fraCycle1.Text = "Interactions"
        Me.fraCycle1.Visible = False
        '
        'grdInteraction
        '
        Me.grdInteraction.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdInteraction.Location = New System.Drawing.Point(0, 13)
        Me.grdInteraction.Name = "grdInteraction"
        Me.grdInteraction.Size = New System.Drawing.Size(451, 269)
        Me.grdInteraction.TabIndex = 9
        '
        'fraStep0
        '
        Me.fraStep0.BackColor = System.Drawing.SystemColors.Control
        Me.fraStep0.Controls.Add(Me.txtTimeNodes)
        Me.fraStep0.Controls.Add(Me.cboStepDepend)
        Me.fraStep0.Controls.Add(Me.optStepControl_4)
        Me.fraStep0.Controls.Add(Me.cboStepMonComp)
        Me.fraStep0.Controls.Add(Me.cboStepMonVar)
        Me.fraStep0.Controls.Add(Me.txtStepExp)
        Me.fraStep0.Controls.Add(Me.cboStepCompVar)
        Me.fraStep0.Controls.Add(Me.txtStepMonVarVal)
        Me.fraStep0.Controls.Add(Me.cboStepMonVarUOM)
        Me.fraStep0.Controls.Add(Me.cboStepTimeUOM)
        Me.fraStep0.Controls.Add(Me.txtStepTime)
        Me.fraStep0.Controls.Add(Me.optStepControl_3)
        Me.fraStep0.Controls.Add(Me.optStepControl_2)
        Me.fraStep0.Controls.Add(Me.optStepControl_1)
        Me.fraStep0.Controls.Add(Me.optStepControl_0)
        Me.fraStep0.Controls.Add(Me.txtStepName)
        Me.fraStep0.Controls.Add(Me.lblTimeNodes)
        Me.fraStep0.Controls.Add(Me.lblCSS)
        Me.fraStep0.Controls.Add(Me.lblRefInt)
        Me.fraStep0.Controls.Add(Me.lblOther)
        Me.fraStep0.Controls.Add(Me.lblEvent)
        Me.fraStep0.Controls.Add(Me.lblStepName)
        Me.fraStep0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraStep0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep0.Location = New System.Drawing.Point(0, 25)
        Me.fraStep0.Name = "fraStep0"
        Me.fraStep0.Padding = New System.Windows.Forms.Padding(0)
        Me.fraStep0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStep0.Size = New System.Drawing.Size(451, 257)
        Me.fraStep0.TabIndex = 9
        Me.fraStep0.TabStop = False
        Me.fraStep0.Text = "Control"
        Me.fraStep0.Visible = False
        '
        'txtTimeNodes
        '
        Me.txtTimeNodes.AcceptsReturn = True
        Me.txtTimeNodes.BackColor = System.Drawing.SystemColors.Window
        Me.txtTimeNodes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTimeNodes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTimeNodes.Location = New System.Drawing.Point(108, 244)
        Me.txtTimeNodes.MaxLength = 0
        Me.txtTimeNodes.Name = "txtTimeNodes"
        Me.txtTimeNodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTimeNodes.Size = New System.Drawing.Size(65, 20)
        Me.txtTimeNodes.TabIndex = 53
        Me.txtTimeNodes.TabStop = False
        Me.txtTimeNodes.Text = "5"
        Me.txtTimeNodes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtTimeNodes.Visible = False
        '
        'cboStepDepend
        '
        Me.cboStepDepend.BackColor = System.Drawing.SystemColors.Window
        Me.cboStepDepend.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStepDepend.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStepDepend.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStepDepend.Location = New System.Drawing.Point(108, 196)
        Me.cboStepDepend.Name = "cboStepDepend"
        Me.cboStepDepend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStepDepend.Size = New System.Drawing.Size(65, 21)
        Me.cboStepDepend.TabIndex = 28
        Me.cboStepDepend.TabStop = False
        '
        'optStepControl_4
        '
        Me.optStepControl_4.BackColor = System.Drawing.SystemColors.Control
        Me.optStepControl_4.Cursor = System.Windows.Forms.Cursors.Default
        Me.optStepControl_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optStepControl_4.Location = New System.Drawing.Point(8, 200)
        Me.optStepControl_4.Name = "optStepControl_4"
        Me.optStepControl_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optStepControl_4.Size = New System.Drawing.Size(107, 20)
        Me.optStepControl_4.TabIndex = 26
        Me.optStepControl_4.TabStop = True
        Me.optStepControl_4.Tag = "Complex"
        Me.optStepControl_4.Text = "Step dependent"
        Me.optStepControl_4.UseVisualStyleBackColor = False
        '
        'cboStepMonComp
        '
        Me.cboStepMonComp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStepMonComp.BackColor = System.Drawing.SystemColors.Window
        Me.cboStepMonComp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStepMonComp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStepMonComp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStepMonComp.Location = New System.Drawing.Point(397, 76)
        Me.cboStepMonComp.Name = "cboStepMonComp"
        Me.cboStepMonComp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStepMonComp.Size = New System.Drawing.Size(41, 21)
        Me.cboStepMonComp.TabIndex = 24
        Me.cboStepMonComp.TabStop = False
        '
        'cboStepMonVar
        '
        Me.cboStepMonVar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStepMonVar.BackColor = System.Drawing.SystemColors.Window
        Me.cboStepMonVar.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStepMonVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStepMonVar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStepMonVar.Location = New System.Drawing.Point(108, 76)
        Me.cboStepMonVar.Name = "cboStepMonVar"
        Me.cboStepMonVar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStepMonVar.Size = New System.Drawing.Size(283, 21)
        Me.cboStepMonVar.TabIndex = 23
        Me.cboStepMonVar.TabStop = False
        '
        'txtStepExp
        '
        Me.txtStepExp.AcceptsReturn = True
        Me.txtStepExp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStepExp.BackColor = System.Drawing.SystemColors.Window
        Me.txtStepExp.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStepExp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStepExp.Location = New System.Drawing.Point(108, 148)
        Me.txtStepExp.MaxLength = 0
        Me.txtStepExp.Name = "txtStepExp"
        Me.txtStepExp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStepExp.Size = New System.Drawing.Size(330, 20)
        Me.txtStepExp.TabIndex = 21
        Me.txtStepExp.TabStop = False
        Me.txtStepExp.Text = "Composite Expression"
        '
        'cboStepCompVar
        '
        Me.cboStepCompVar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboStepCompVar.BackColor = System.Drawing.SystemColors.Window
        Me.cboStepCompVar.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStepCompVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStepCompVar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStepCompVar.Location = New System.Drawing.Point(108, 124)
        Me.cboStepCompVar.Name = "cboStepCompVar"
        Me.cboStepCompVar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStepCompVar.Size = New System.Drawing.Size(283, 21)
        Me.cboStepCompVar.Sorted = True
        Me.cboStepCompVar.TabIndex = 20
        Me.cboStepCompVar.TabStop = False
        '
        'txtStepMonVarVal
        '
        Me.txtStepMonVarVal.AcceptsReturn = True
        Me.txtStepMonVarVal.BackColor = System.Drawing.SystemColors.Window
        Me.txtStepMonVarVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStepMonVarVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStepMonVarVal.Location = New System.Drawing.Point(108, 100)
        Me.txtStepMonVarVal.MaxLength = 0
        Me.txtStepMonVarVal.Name = "txtStepMonVarVal"
        Me.txtStepMonVarVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStepMonVarVal.Size = New System.Drawing.Size(113, 20)
        Me.txtStepMonVarVal.TabIndex = 19
        Me.txtStepMonVarVal.TabStop = False
        Me.txtStepMonVarVal.Text = "999999.4444"
        Me.txtStepMonVarVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cboStepMonVarUOM
        '
        Me.cboStepMonVarUOM.BackColor = System.Drawing.SystemColors.Window
        Me.cboStepMonVarUOM.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStepMonVarUOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStepMonVarUOM.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStepMonVarUOM.Location = New System.Drawing.Point(224, 100)
        Me.cboStepMonVarUOM.Name = "cboStepMonVarUOM"
        Me.cboStepMonVarUOM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStepMonVarUOM.Size = New System.Drawing.Size(97, 21)
        Me.cboStepMonVarUOM.TabIndex = 18
        Me.cboStepMonVarUOM.TabStop = False
        '
        'cboStepTimeUOM
        '
        Me.cboStepTimeUOM.BackColor = System.Drawing.SystemColors.Window
        Me.cboStepTimeUOM.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStepTimeUOM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStepTimeUOM.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStepTimeUOM.Location = New System.Drawing.Point(224, 44)
        Me.cboStepTimeUOM.Name = "cboStepTimeUOM"
        Me.cboStepTimeUOM.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStepTimeUOM.Size = New System.Drawing.Size(45, 21)
        Me.cboStepTimeUOM.TabIndex = 17
        Me.cboStepTimeUOM.TabStop = False
        '
        'txtStepTime
        '
        Me.txtStepTime.AcceptsReturn = True
        Me.txtStepTime.BackColor = System.Drawing.SystemColors.Window
        Me.txtStepTime.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStepTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStepTime.Location = New System.Drawing.Point(108, 44)
        Me.txtStepTime.MaxLength = 0
        Me.txtStepTime.Name = "txtStepTime"
        Me.txtStepTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStepTime.Size = New System.Drawing.Size(113, 20)
        Me.txtStepTime.TabIndex = 16
        Me.txtStepTime.TabStop = False
        Me.txtStepTime.Text = "999999.9999"
        Me.txtStepTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'optStepControl_3
        '
        Me.optStepControl_3.BackColor = System.Drawing.SystemColors.Control
        Me.optStepControl_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.optStepControl_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optStepControl_3.Location = New System.Drawing.Point(16, 152)
        Me.optStepControl_3.Name = "optStepControl_3"
        Me.optStepControl_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optStepControl_3.Size = New System.Drawing.Size(89, 20)
        Me.optStepControl_3.TabIndex = 15
        Me.optStepControl_3.TabStop = True
        Me.optStepControl_3.Tag = "Complex"
        Me.optStepControl_3.Text = "Expression"
        Me.optStepControl_3.UseVisualStyleBackColor = False
        '
        'optStepControl_2
        '
        Me.optStepControl_2.BackColor = System.Drawing.SystemColors.Control
        Me.optStepControl_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.optStepControl_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optStepControl_2.Location = New System.Drawing.Point(16, 128)
        Me.optStepControl_2.Name = "optStepControl_2"
        Me.optStepControl_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optStepControl_2.Size = New System.Drawing.Size(84, 20)
        Me.optStepControl_2.TabIndex = 14
        Me.optStepControl_2.TabStop = True
        Me.optStepControl_2.Tag = "Variable"
        Me.optStepControl_2.Text = "Variable"
        Me.optStepControl_2.UseVisualStyleBackColor = False
        '
        'optStepControl_1
        '
        Me.optStepControl_1.BackColor = System.Drawing.SystemColors.Control
        Me.optStepControl_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.optStepControl_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optStepControl_1.Location = New System.Drawing.Point(16, 104)
        Me.optStepControl_1.Name = "optStepControl_1"
        Me.optStepControl_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optStepControl_1.Size = New System.Drawing.Size(84, 20)
        Me.optStepControl_1.TabIndex = 13
        Me.optStepControl_1.TabStop = True
        Me.optStepControl_1.Tag = "Value"
        Me.optStepControl_1.Text = "Value"
        Me.optStepControl_1.UseVisualStyleBackColor = False
        '
        'optStepControl_0
        '
        Me.optStepControl_0.BackColor = System.Drawing.SystemColors.Control
        Me.optStepControl_0.Checked = True
        Me.optStepControl_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.optStepControl_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optStepControl_0.Location = New System.Drawing.Point(8, 45)
        Me.optStepControl_0.Name = "optStepControl_0"
        Me.optStepControl_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optStepControl_0.Size = New System.Drawing.Size(89, 20)
        Me.optStepControl_0.TabIndex = 12
        Me.optStepControl_0.TabStop = True
        Me.optStepControl_0.Tag = "Time"
        Me.optStepControl_0.Text = "Time driven"
        Me.optStepControl_0.UseVisualStyleBackColor = False
        '
        'txtStepName
        '
        Me.txtStepName.AcceptsReturn = True
        Me.txtStepName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStepName.BackColor = System.Drawing.SystemColors.Window
        Me.txtStepName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStepName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStepName.Location = New System.Drawing.Point(68, 16)
        Me.txtStepName.MaxLength = 0
        Me.txtStepName.Name = "txtStepName"
        Me.txtStepName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStepName.Size = New System.Drawing.Size(370, 20)
        Me.txtStepName.TabIndex = 10
        Me.txtStepName.TabStop = False
        Me.txtStepName.Text = "Short description of the current step"
        '
        'lblTimeNodes
        '
        Me.lblTimeNodes.BackColor = System.Drawing.SystemColors.Control
        Me.lblTimeNodes.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTimeNodes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTimeNodes.Location = New System.Drawing.Point(8, 248)
        Me.lblTimeNodes.Name = "lblTimeNodes"
        Me.lblTimeNodes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTimeNodes.Size = New System.Drawing.Size(89, 20)
        Me.lblTimeNodes.TabIndex = 52
        Me.lblTimeNodes.Text = "Time nodes"
        Me.lblTimeNodes.Visible = False
        '
        'lblCSS
        '
        Me.lblCSS.BackColor = System.Drawing.SystemColors.Control
        Me.lblCSS.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCSS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCSS.Location = New System.Drawing.Point(8, 228)
        Me.lblCSS.Name = "lblCSS"
        Me.lblCSS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCSS.Size = New System.Drawing.Size(107, 20)
        Me.lblCSS.TabIndex = 51
        Me.lblCSS.Text = "Cyclic Steady-State"
        Me.lblCSS.Visible = False
        '
        'lblRefInt
        '
        Me.lblRefInt.BackColor = System.Drawing.SystemColors.Control
        Me.lblRefInt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRefInt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRefInt.Location = New System.Drawing.Point(8, 48)
        Me.lblRefInt.Name = "lblRefInt"
        Me.lblRefInt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRefInt.Size = New System.Drawing.Size(357, 13)
        Me.lblRefInt.TabIndex = 29
        Me.lblRefInt.Text = "This step is tied to step X"
        Me.lblRefInt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblRefInt.Visible = False
        '
        'lblOther
        '
        Me.lblOther.BackColor = System.Drawing.SystemColors.Control
        Me.lblOther.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOther.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOther.Location = New System.Drawing.Point(8, 180)
        Me.lblOther.Name = "lblOther"
        Me.lblOther.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOther.Size = New System.Drawing.Size(65, 20)
        Me.lblOther.TabIndex = 27
        Me.lblOther.Text = "Other"
        '
        'lblEvent
        '
        Me.lblEvent.BackColor = System.Drawing.SystemColors.Control
        Me.lblEvent.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEvent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEvent.Location = New System.Drawing.Point(8, 80)
        Me.lblEvent.Name = "lblEvent"
        Me.lblEvent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEvent.Size = New System.Drawing.Size(94, 20)
        Me.lblEvent.TabIndex = 22
        Me.lblEvent.Text = "Event driven"
        '
        'lblStepName
        '
        Me.lblStepName.BackColor = System.Drawing.SystemColors.Control
        Me.lblStepName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStepName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStepName.Location = New System.Drawing.Point(8, 20)
        Me.lblStepName.Name = "lblStepName"
        Me.lblStepName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStepName.Size = New System.Drawing.Size(61, 20)
        Me.lblStepName.TabIndex = 11
        Me.lblStepName.Text = "Description"
        '
        'fraStep2
        '
        Me.fraStep2.BackColor = System.Drawing.SystemColors.Control
        Me.fraStep2.Controls.Add(Me.chkStepOpt2)
        Me.fraStep2.Controls.Add(Me.txtStepOpt)
        Me.fraStep2.Controls.Add(Me.chkStepOpt1)
        Me.fraStep2.Controls.Add(Me.lblStepOpt)
        Me.fraStep2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraStep2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStep2.Location = New System.Drawing.Point(0, 25)
        Me.fraStep2.Name = "fraStep2"
        Me.fraStep2.Padding = New System.Windows.Forms.Padding(0)
        Me.fraStep2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStep2.Size = New System.Drawing.Size(451, 257)
        Me.fraStep2.TabIndex = 41
        Me.fraStep2.TabStop = False
        Me.fraStep2.Text = "Other"
        Me.fraStep2.Visible = False
        '
        'chkStepOpt2
        '
        Me.chkStepOpt2.BackColor = System.Drawing.SystemColors.Control
        Me.chkStepOpt2.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkStepOpt2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkStepOpt2.Location = New System.Drawing.Point(12, 68)
        Me.chkStepOpt2.Name = "chkStepOpt2"
        Me.chkStepOpt2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkStepOpt2.Size = New System.Drawing.Size(193, 17)
        Me.chkStepOpt2.TabIndex = 45
        Me.chkStepOpt2.Text = "Take snapshot at end of step"
        Me.chkStepOpt2.UseVisualStyleBackColor = False
        '
        'txtStepOpt
        '
        Me.txtStepOpt.AcceptsReturn = True
        Me.txtStepOpt.BackColor = System.Drawing.SystemColors.Window
        Me.txtStepOpt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtStepOpt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtStepOpt.Location = New System.Drawing.Point(76, 43)
        Me.txtStepOpt.MaxLength = 0
        Me.txtStepOpt.Name = "txtStepOpt"
        Me.txtStepOpt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtStepOpt.Size = New System.Drawing.Size(129, 20)
        Me.txtStepOpt.TabIndex = 44
        Me.txtStepOpt.Text = "[Undefined]"
        '
        'chkStepOpt1
        '
        Me.chkStepOpt1.BackColor = System.Drawing.SystemColors.Control
        Me.chkStepOpt1.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkStepOpt1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkStepOpt1.Location = New System.Drawing.Point(12, 20)
        Me.chkStepOpt1.Name = "chkStepOpt1"
        Me.chkStepOpt1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkStepOpt1.Size = New System.Drawing.Size(193, 17)
        Me.chkStepOpt1.TabIndex = 42
        Me.chkStepOpt1.Text = "Execute end of step script"
        Me.chkStepOpt1.UseVisualStyleBackColor = False
        '
        'lblStepOpt
        '
        Me.lblStepOpt.BackColor = System.Drawing.SystemColors.Control
        Me.lblStepOpt.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStepOpt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStepOpt.Location = New System.Drawing.Point(12, 44)
        Me.lblStepOpt.Name = "lblStepOpt"
        Me.lblStepOpt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStepOpt.Size = New System.Drawing.Size(65, 17)
        Me.lblStepOpt.TabIndex = 43
        Me.lblStepOpt.Text = "Script name"
        '
        'imgProgress
        '
        Me.imgProgress.ImageStream = CType(resources.GetObject("imgProgress.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgProgress.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.imgProgress.Images.SetKeyName(0, "")
        Me.imgProgress.Images.SetKeyName(1, "")
        Me.imgProgress.Images.SetKeyName(2, "")
        Me.imgProgress.Images.SetKeyName(3, "")
        Me.imgProgress.Images.SetKeyName(4, "")
        Me.imgProgress.Images.SetKeyName(5, "")
        Me.imgProgress.Images.SetKeyName(6, "")
        Me.imgProgress.Images.SetKeyName(7, "")
        Me.imgProgress.Images.SetKeyName(8, "LeafGood")
        Me.imgProgress.Images.SetKeyName(9, "LeafBad")
        Me.imgProgress.Images.SetKeyName(10, "LightOn")
        Me.imgProgress.Images.SetKeyName(11, "LightOff")
        Me.imgProgress.Images.SetKeyName(12, "Critical")
        Me.imgProgress.Images.SetKeyName(13, "Question")
        Me.imgProgress.Images.SetKeyName(14, "Exclamation")
        Me.imgProgress.Images.SetKeyName(15, "Information")
        Me.imgProgress.Images.SetKeyName(16, "Sleep")
        Me.imgProgress.Images.SetKeyName(17, "Build")
        Me.imgProgress.Images.SetKeyName(18, "Unlock")
        Me.imgProgress.Images.SetKeyName(19, "Lock")
        Me.imgProgress.Images.SetKeyName(20, "Work")
        Me.imgProgress.Images.SetKeyName(21, "Pulse")
        Me.imgProgress.Images.SetKeyName(22, "Script")
        Me.imgProgress.Images.SetKeyName(23, "Tick")
        Me.imgProgress.Images.SetKeyName(24, "Cross")
        '
        'imgToolbar
        '
        Me.imgToolbar.ImageStream = CType(resources.GetObject("imgToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbar.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.imgToolbar.Images.SetKeyName(0, "Task")
        Me.imgToolbar.Images.SetKeyName(1, "Step")
        Me.imgToolbar.Images.SetKeyName(2, "Delete")
        Me.imgToolbar.Images.SetKeyName(3, "Check")
        Me.imgToolbar.Images.SetKeyName(4, "AddTask")
        Me.imgToolbar.Images.SetKeyName(5, "MakeTask")
        Me.imgToolbar.Images.SetKeyName(6, "ActivateTask")
        Me.imgToolbar.Images.SetKeyName(7, "DeactivateTask")
        Me.imgToolbar.Images.SetKeyName(8, "Trash")
        Me.imgToolbar.Images.SetKeyName(9, "Time")
        Me.imgToolbar.Images.SetKeyName(10, "Event")
        Me.imgToolbar.Images.SetKeyName(11, "Bell")
        Me.imgToolbar.Images.SetKeyName(12, "Kazi")
        Me.imgToolbar.Images.SetKeyName(13, "Stop")
        Me.imgToolbar.Images.SetKeyName(14, "Info")
        Me.imgToolbar.Images.SetKeyName(15, "Duration")
        Me.imgToolbar.Images.SetKeyName(16, "Option")
        Me.imgToolbar.Images.SetKeyName(17, "Variable")
        Me.imgToolbar.Images.SetKeyName(18, "Help")
        Me.imgToolbar.Images.SetKeyName(19, "Print")
        '
        'txtCycleName
        '
        Me.txtCycleName.AcceptsReturn = True
        Me.txtCycleName.BackColor = System.Drawing.SystemColors.Window
        Me.txtCycleName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCycleName.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtCycleName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCycleName.Location = New System.Drawing.Point(3, 16)
        Me.txtCycleName.MaxLength = 0
        Me.txtCycleName.Name = "txtCycleName"
        Me.txtCycleName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCycleName.Size = New System.Drawing.Size(451, 20)
        Me.txtCycleName.TabIndex = 4
        Me.txtCycleName.Text = "Short description of the current cycle"
        Me.txtCycleName.Visible = False
        '
        'ContextStep
        '
        Me.ContextStep.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuControl, Me.mnuManipulated, Me.mnuInteractions, Me.mnuOther, Me.mnuAddStep, Me.mnuDeleteStep})
        Me.ContextStep.Name = "ContextStep"
        Me.ContextStep.Size = New System.Drawing.Size(152, 136)
        '
        'mnuControl
        '
        Me.mnuControl.Name = "mnuControl"
        Me.mnuControl.Size = New System.Drawing.Size(151, 22)
        Me.mnuControl.Tag = "Control"
        Me.mnuControl.Text = "Control"
        '
        'mnuManipulated
        '
        Me.mnuManipulated.Name = "mnuManipulated"
        Me.mnuManipulated.Size = New System.Drawing.Size(151, 22)
        Me.mnuManipulated.Tag = "Manipulated"
        Me.mnuManipulated.Text = "Manipulated"
        '
        'mnuInteractions
        '
        Me.mnuInteractions.Name = "mnuInteractions"
        Me.mnuInteractions.Size = New System.Drawing.Size(151, 22)
        Me.mnuInteractions.Tag = "Interactions"
        Me.mnuInteractions.Text = "Interactions"
        '
        'mnuOther
        '
        Me.mnuOther.Name = "mnuOther"
        Me.mnuOther.Size = New System.Drawing.Size(151, 22)
        Me.mnuOther.Tag = "Other"
        Me.mnuOther.Text = "Other"
        '
        'mnuAddStep
        '
        Me.mnuAddStep.Name = "mnuAddStep"
        Me.mnuAddStep.Size = New System.Drawing.Size(151, 22)
        Me.mnuAddStep.Tag = "AddStep"
        Me.mnuAddStep.Text = "Add/Insert Step"
        '
        'mnuDeleteStep
        '
        Me.mnuDeleteStep.Name = "mnuDeleteStep"
        Me.mnuDeleteStep.Size = New System.Drawing.Size(151, 22)
        Me.mnuDeleteStep.Tag = "DeleteStep"
        Me.mnuDeleteStep.Text = "Delete Step"
        '
        'ContextCycle
        '
        Me.ContextCycle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptions, Me.mnuNew, Me.mnuGenerate, Me.mnuActivate, Me.mnuDeleteCycle})
        Me.ContextCycle.Name = "ContextCycle"
        Me.ContextCycle.Size = New System.Drawing.Size(145, 114)
        '
        'mnuOptions
        '
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(144, 22)
        Me.mnuOptions.Tag = "Options"
        Me.mnuOptions.Text = "Options"
        '
        'mnuNew
        '
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.Size = New System.Drawing.Size(144, 22)
        Me.mnuNew.Tag = "New"
        Me.mnuNew.Text = "New Cycle"
        '
        'mnuGenerate
        '
        Me.mnuGenerate.Name = "mnuGenerate"
        Me.mnuGenerate.Size = New System.Drawing.Size(144, 22)
        Me.mnuGenerate.Tag = "Generate"
        Me.mnuGenerate.Text = "Generate Task"
        '
        'mnuActivate
        '
        Me.mnuActivate.Name = "mnuActivate"
        Me.mnuActivate.Size = New System.Drawing.Size(144, 22)
        Me.mnuActivate.Tag = "Activate"
        Me.mnuActivate.Text = "Activate Cycle"
        '
        'mnuDeleteCycle
        '
        Me.mnuDeleteCycle.Name = "mnuDeleteCycle"
        Me.mnuDeleteCycle.Size = New System.Drawing.Size(144, 22)
        Me.mnuDeleteCycle.Tag = "DeleteCycle"
        Me.mnuDeleteCycle.Text = "Delete Cycle"
        '
        'stbMain
        '
        Me.stbMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stbMain_Status, Me.stbMain_Active, Me.stbMain_Progress})
        Me.stbMain.Location = New System.Drawing.Point(0, 401)
        Me.stbMain.Name = "stbMain"
        Me.stbMain.Size = New System.Drawing.Size(457, 22)
        Me.stbMain.TabIndex = 1
        '
        'stbMain_Status
        '
        Me.stbMain_Status.AutoSize = False
        Me.stbMain_Status.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.stbMain_Status.Name = "stbMain_Status"
        Me.stbMain_Status.Size = New System.Drawing.Size(150, 17)
        Me.stbMain_Status.Tag = "Status"
        Me.stbMain_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbMain_Active
        '
        Me.stbMain_Active.AutoSize = False
        Me.stbMain_Active.DoubleClickEnabled = True
        Me.stbMain_Active.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.stbMain_Active.Name = "stbMain_Active"
        Me.stbMain_Active.Size = New System.Drawing.Size(100, 17)
        Me.stbMain_Active.Tag = "Active"
        Me.stbMain_Active.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbMain_Progress
        '
        Me.stbMain_Progress.Name = "stbMain_Progress"
        Me.stbMain_Progress.Size = New System.Drawing.Size(100, 16)
        '
        'tbrMain
        '
        Me.tbrMain.CanOverflow = False
        Me.tbrMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbrMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrMain.ImageList = Me.imgToolbar
        Me.tbrMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrMain_Cycle, Me.tbrMain_Step, Me.tbrMain_Variables, Me.tbrMain_Print, Me.tbrMain_Help})
        Me.tbrMain.Location = New System.Drawing.Point(3, 16)
        Me.tbrMain.Name = "tbrMain"
        Me.tbrMain.Size = New System.Drawing.Size(451, 36)
        Me.tbrMain.TabIndex = 0
        '
        'tbrMain_Cycle
        '
        Me.tbrMain_Cycle.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MIOptions, Me.MINew, Me.MIGenerate, Me.MIActivate, Me.MIDeleteCycle})
        Me.tbrMain_Cycle.Image = CType(resources.GetObject("tbrMain_Cycle.Image"), System.Drawing.Image)
        Me.tbrMain_Cycle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_Cycle.Name = "tbrMain_Cycle"
        Me.tbrMain_Cycle.Size = New System.Drawing.Size(49, 33)
        Me.tbrMain_Cycle.Tag = "Cycle"
        Me.tbrMain_Cycle.Text = "Cycle"
        Me.tbrMain_Cycle.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbrMain_Cycle.ToolTipText = "Cycle controls/functions"
        '
        'MIOptions
        '
        Me.MIOptions.Name = "MIOptions"
        Me.MIOptions.Size = New System.Drawing.Size(144, 22)
        Me.MIOptions.Tag = "Options"
        Me.MIOptions.Text = "Cycle Options"
        '
        'MINew
        '
        Me.MINew.Name = "MINew"
        Me.MINew.Size = New System.Drawing.Size(144, 22)
        Me.MINew.Tag = "New"
        Me.MINew.Text = "New Cycle"
        '
        'MIGenerate
        '
        Me.MIGenerate.Name = "MIGenerate"
        Me.MIGenerate.Size = New System.Drawing.Size(144, 22)
        Me.MIGenerate.Tag = "Generate"
        Me.MIGenerate.Text = "Generate Task"
        '
        'MIActivate
        '
        Me.MIActivate.Name = "MIActivate"
        Me.MIActivate.Size = New System.Drawing.Size(144, 22)
        Me.MIActivate.Tag = "Activate"
        Me.MIActivate.Text = "Activate Cycle"
        '
        'MIDeleteCycle
        '
        Me.MIDeleteCycle.Name = "MIDeleteCycle"
        Me.MIDeleteCycle.Size = New System.Drawing.Size(144, 22)
        Me.MIDeleteCycle.Tag = "DeleteCycle"
        Me.MIDeleteCycle.Text = "Delete Cycle"
        '
        'tbrMain_Step
        '
        Me.tbrMain_Step.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MIControl, Me.MIManipulated, Me.MIInteractions, Me.MIOther, Me.MIAddStep, Me.MIDeleteStep})
        Me.tbrMain_Step.Image = CType(resources.GetObject("tbrMain_Step.Image"), System.Drawing.Image)
        Me.tbrMain_Step.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_Step.Name = "tbrMain_Step"
        Me.tbrMain_Step.Size = New System.Drawing.Size(45, 33)
        Me.tbrMain_Step.Tag = "Step"
        Me.tbrMain_Step.Text = "Step"
        Me.tbrMain_Step.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbrMain_Step.ToolTipText = "Step controls/functions"
        '
        'MIControl
        '
        Me.MIControl.Name = "MIControl"
        Me.MIControl.Size = New System.Drawing.Size(151, 22)
        Me.MIControl.Tag = "Control"
        Me.MIControl.Text = "Control"
        '
        'MIManipulated
        '
        Me.MIManipulated.Name = "MIManipulated"
        Me.MIManipulated.Size = New System.Drawing.Size(151, 22)
        Me.MIManipulated.Tag = "Manipulated"
        Me.MIManipulated.Text = "Manipulated"
        '
        'MIInteractions
        '
        Me.MIInteractions.Name = "MIInteractions"
        Me.MIInteractions.Size = New System.Drawing.Size(151, 22)
        Me.MIInteractions.Tag = "Interactions"
        Me.MIInteractions.Text = "Interactions"
        '
        'MIOther
        '
        Me.MIOther.Name = "MIOther"
        Me.MIOther.Size = New System.Drawing.Size(151, 22)
        Me.MIOther.Tag = "Other"
        Me.MIOther.Text = "Other"
        '
        'MIAddStep
        '
        Me.MIAddStep.Name = "MIAddStep"
        Me.MIAddStep.Size = New System.Drawing.Size(151, 22)
        Me.MIAddStep.Tag = "AddStep"
        Me.MIAddStep.Text = "Add/Insert Step"
        '
        'MIDeleteStep
        '
        Me.MIDeleteStep.Name = "MIDeleteStep"
        Me.MIDeleteStep.Size = New System.Drawing.Size(151, 22)
        Me.MIDeleteStep.Tag = "DeleteStep"
        Me.MIDeleteStep.Text = "Delete Step"
        '
        'tbrMain_Variables
        '
        Me.tbrMain_Variables.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MIAddVariables, Me.MIDeleteVariables})
        Me.tbrMain_Variables.Image = CType(resources.GetObject("tbrMain_Variables.Image"), System.Drawing.Image)
        Me.tbrMain_Variables.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrMain_Variables.Name = "tbrMain_Variables"
        Me.tbrMain_Variables.Size = New System.Drawing.Size(61, 33)
        Me.tbrMain_Variables.Tag = "Variable"
        Me.tbrMain_Variables.Text = "Variable"
        Me.tbrMain_Variables.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbrMain_Variables.ToolTipText = "Manipulated variables"
        '
        'MIAddVariables
        '
        Me.MIAddVariables.Name = "MIAddVariables"
        Me.MIAddVariables.Size = New System.Drawing.Size(155, 22)
        Me.MIAddVariables.Tag = "AddVariables"
        Me.MIAddVariables.Text = "Add Variable/s"
        '
        'MIDeleteVariables
        '
        Me.MIDeleteVariables.Name = "MIDeleteVariables"
        Me.MIDeleteVariables.Size = New System.Drawing.Size(155, 22)
        Me.MIDeleteVariables.Tag = "DeleteVariables"
        Me.MIDeleteVariables.Text = "Delete Variable/s"
        '
        'tbrMain_Print
        '
        Me.tbrMain_Print.ImageKey = "Print"
        Me.tbrMain_Print.Name = "tbrMain_Print"
        Me.tbrMain_Print.Size = New System.Drawing.Size(33, 33)
        Me.tbrMain_Print.Tag = "Print"
        Me.tbrMain_Print.Text = "Print"
        Me.tbrMain_Print.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbrMain_Print.ToolTipText = "Print current view"
        '
        'tbrMain_Help
        '
        Me.tbrMain_Help.ImageKey = "Help"
        Me.tbrMain_Help.Name = "tbrMain_Help"
        Me.tbrMain_Help.Size = New System.Drawing.Size(32, 33)
        Me.tbrMain_Help.Tag = "Help"
        Me.tbrMain_Help.Text = "Help"
        Me.tbrMain_Help.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbrMain_Help.ToolTipText = "Display help"
        '
        'lblNoOpen
        '
        Me.lblNoOpen.AutoSize = True
        Me.lblNoOpen.BackColor = System.Drawing.SystemColors.Control
        Me.lblNoOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNoOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNoOpen.Location = New System.Drawing.Point(74, 58)
        Me.lblNoOpen.Name = "lblNoOpen"
        Me.lblNoOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNoOpen.Size = New System.Drawing.Size(275, 13)
        Me.lblNoOpen.TabIndex = 50
        Me.lblNoOpen.Text = "Cycle Orgainzer will not open as the simulation is running!"
        Me.lblNoOpen.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblNoOpen.Visible = False
        '
        'mnuCycle
        '
        Me.mnuCycle.Name = "mnuCycle"
        Me.mnuCycle.Size = New System.Drawing.Size(32, 19)
        Me.mnuCycle.Text = "Cycle"
        '
        'mnuStep
        '
        Me.mnuStep.Name = "mnuStep"
        Me.mnuStep.Size = New System.Drawing.Size(32, 19)
        Me.mnuStep.Text = "Step"
        '
        'mnuVar
        '
        Me.mnuVar.Name = "mnuVar"
        Me.mnuVar.Size = New System.Drawing.Size(32, 19)
        Me.mnuVar.Text = "Variable"
        '
        'ContextVar
        '
        Me.ContextVar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddVariables, Me.mnuDeleteVariables, Me.mnuCopyVariables, Me.mnuPasteVariables})
        Me.ContextVar.Name = "ContextVar"
        Me.ContextVar.Size = New System.Drawing.Size(106, 92)
        '
        'mnuAddVariables
        '
        Me.mnuAddVariables.Name = "mnuAddVariables"
        Me.mnuAddVariables.Size = New System.Drawing.Size(105, 22)
        Me.mnuAddVariables.Tag = "Add"
        Me.mnuAddVariables.Text = "Add"
        '
        'mnuDeleteVariables
        '
        Me.mnuDeleteVariables.Name = "mnuDeleteVariables"
        Me.mnuDeleteVariables.Size = New System.Drawing.Size(105, 22)
        Me.mnuDeleteVariables.Tag = "Delete"
        Me.mnuDeleteVariables.Text = "Delete"
        '
        'mnuCopyVariables
        '
        Me.mnuCopyVariables.Name = "mnuCopyVariables"
        Me.mnuCopyVariables.Size = New System.Drawing.Size(105, 22)
        Me.mnuCopyVariables.Text = "Copy"
        '
        'mnuPasteVariables
        '
        Me.mnuPasteVariables.Name = "mnuPasteVariables"
        Me.mnuPasteVariables.Size = New System.Drawing.Size(105, 22)
        Me.mnuPasteVariables.Text = "Paste"
        '
        'ContextPrintI
        '
        Me.ContextPrintI.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInteractionsPrint})
        Me.ContextPrintI.Name = "ContextPrintI"
        Me.ContextPrintI.Size = New System.Drawing.Size(97, 26)
        '
        'mnuInteractionsPrint
        '
        Me.mnuInteractionsPrint.Name = "mnuInteractionsPrint"
        Me.mnuInteractionsPrint.Size = New System.Drawing.Size(96, 22)
        Me.mnuInteractionsPrint.Text = "Print"
        '
        'grpCycle
        '
        Me.grpCycle.Controls.Add(Me.fraCycle0)
        Me.grpCycle.Controls.Add(Me.fraCycle1)
        Me.grpCycle.Controls.Add(Me.pnlStep)
        Me.grpCycle.Controls.Add(Me.txtCycleName)
        Me.grpCycle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpCycle.Location = New System.Drawing.Point(0, 0)
        Me.grpCycle.Name = "grpCycle"
        Me.grpCycle.Size = New System.Drawing.Size(457, 321)
        Me.grpCycle.TabIndex = 52
        Me.grpCycle.TabStop = False
        '
        'pnlStep
        '
        Me.pnlStep.Controls.Add(Me.fraStep0)
        Me.pnlStep.Controls.Add(Me.fraStep1)
        Me.pnlStep.Controls.Add(Me.fraStep2)
        Me.pnlStep.Controls.Add(Me.tbsSteps)
        Me.pnlStep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep.Location = New System.Drawing.Point(3, 36)
        Me.pnlStep.Name = "pnlStep"
        Me.pnlStep.Size = New System.Drawing.Size(451, 282)
        Me.pnlStep.TabIndex = 5
        '
        'tbsSteps
        '
        Me.tbsSteps.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbsSteps.Location = New System.Drawing.Point(0, 0)
        Me.tbsSteps.Name = "tbsSteps"
        Me.tbsSteps.SelectedIndex = 0
        Me.tbsSteps.ShowToolTips = True
        Me.tbsSteps.Size = New System.Drawing.Size(451, 25)
        Me.tbsSteps.TabIndex = 0
        '
        'grpMenu
        '
        Me.grpMenu.Controls.Add(Me.tbrMain)
        Me.grpMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpMenu.Location = New System.Drawing.Point(0, 0)
        Me.grpMenu.Name = "grpMenu"
        Me.grpMenu.Size = New System.Drawing.Size(457, 55)
        Me.grpMenu.TabIndex = 53
        Me.grpMenu.TabStop = False
        '
        'tbsCycles
        '
        Me.tbsCycles.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbsCycles.Location = New System.Drawing.Point(0, 55)
        Me.tbsCycles.Name = "tbsCycles"
        Me.tbsCycles.SelectedIndex = 0
        Me.tbsCycles.ShowToolTips = True
        Me.tbsCycles.Size = New System.Drawing.Size(457, 25)
        Me.tbsCycles.TabIndex = 56
        '
        'pnlCycle
        '
        Me.pnlCycle.Controls.Add(Me.grpCycle)
        Me.pnlCycle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCycle.Location = New System.Drawing.Point(0, 80)
        Me.pnlCycle.Name = "pnlCycle"
        Me.pnlCycle.Size = New System.Drawing.Size(457, 321)
        Me.pnlCycle.TabIndex = 57
        '
        'CycleOrganizer
        '
        Me.Controls.Add(Me.pnlCycle)
        Me.Controls.Add(Me.tbsCycles)
        Me.Controls.Add(Me.grpMenu)
        Me.Controls.Add(Me.stbMain)
        Me.Controls.Add(Me.lblNoOpen)
        Me.Name = "CycleOrganizer"
        Me.Size = New System.Drawing.Size(457, 423)
        Me.fraStep1.ResumeLayout(False)
        Me.ContextMani.ResumeLayout(False)
        CType(Me.grdManip, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraCycle0.ResumeLayout(False)
        Me.fraCycle0.PerformLayout()
        Me.fraCycle1.ResumeLayout(False)
        CType(Me.grdInteraction, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraStep0.ResumeLayout(False)
        Me.fraStep0.PerformLayout()
        Me.fraStep2.ResumeLayout(False)
        Me.fraStep2.PerformLayout()
        Me.ContextStep.ResumeLayout(False)
        Me.ContextCycle.ResumeLayout(False)
        Me.stbMain.ResumeLayout(False)
        Me.stbMain.PerformLayout()
        Me.tbrMain.ResumeLayout(False)
        Me.tbrMain.PerformLayout()
        Me.ContextVar.ResumeLayout(False)
        Me.ContextPrintI.ResumeLayout(False)
        Me.grpCycle.ResumeLayout(False)
        Me.grpCycle.PerformLayout()
        Me.pnlStep.ResumeLayout(False)
        Me.grpMenu.ResumeLayout(False)
        Me.grpMenu.PerformLayout()
        Me.pnlCycle.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
