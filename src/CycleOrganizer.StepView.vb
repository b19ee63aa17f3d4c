' Drives the step pane of the cycle organizer: menu commands switch which step frame is shown, add
' or delete steps in the current cycle, and rebuild the step's control settings,
' manipulated-variable grid, interaction grid and options from COData. Adding or deleting a step
' first changes the step collection, then AdjustIntAdd or AdjustIntDel renumbers step-dependency
' and interaction partner references, and only then are CycleDirty and PrepareStepTabs called. The
' flags bInitialise and bStepUpdate decide whether control events write back to COData or are
' treated as echoes of a rebuild. Option Compare Text makes the string Select Case tests
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ADSIMShared.General
Imports System.Math
Imports Infragistics.Win.UltraWinGrid

Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

    'Step Drawing Subroutines
    Private Sub HandleStepMenuItem(ByVal strItem As String)
        ' Every step command hides the cycle frame first, so at most the step frames or the
        ' interaction frame are left for the cases below to show.
        If fraCycle0.Visible = True Then fraCycle0.Visible = False

        ' Each view case shows exactly one of fraStep0, fraStep1, fraStep2 or fraCycle1 and hides
        ' the rest; the tab strip is hidden only for Interactions, which covers all steps at once.
        Select Case strItem
            Case "Control"
                If tbsSteps.Visible = False Then tbsSteps.Visible = True
                fraStep0.Visible = True
                fraStep1.Visible = False
                fraStep2.Visible = False
                fraCycle1.Visible = False
            Case "Manipulated"
                ' The significant-figure count is re-read from the registry each time the
                ' Manipulated view opens; a value of zero or less falls back to 8 digits.
                GetSigFigValueFromRegistry(lSigFig)
                If lSigFig <= 0 Then lSigFig = 8

                If tbsSteps.Visible = False Then tbsSteps.Visible = True
                fraStep0.Visible = False
                fraStep1.Visible = True
                fraStep2.Visible = False
                fraCycle1.Visible = False
                ' Delete Variables is only enabled when the current step has at least one
                ' manipulated variable to remove.
                MIDeleteVariables.Enabled = COData.Cycles(CurrentCycle()).Steps(CurrentStep).Manipulated.Count > 0

            Case "Interactions"
                If tbsSteps.Visible = True Then tbsSteps.Visible = False
                fraStep0.Visible = False
                fraStep1.Visible = False
                fraStep2.Visible = False
                fraCycle1.Visible = True
            Case "Other"
                If tbsSteps.Visible = False Then tbsSteps.Visible = True
                fraStep0.Visible = False
                fraStep1.Visible = False
                fraStep2.Visible = True
                fraCycle1.Visible = False
            Case "AddStep"
                Dim fAdd As frmAddStep
                Dim MsgBoxValue As Integer
                Dim iFrom As Integer
                fAdd = New frmAddStep
                fAdd.[Step] = CurrentStep()
                fAdd.StartPosition = FormStartPosition.CenterScreen
                fAdd.ShowDialog()
                If fAdd.Button <> 2 Then
                    Cursor = Cursors.WaitCursor

                    iFrom = CurrentStep()
                    ' The copy question is asked before the insert, so its answer is known when
                    ' the new step is created.
                    MsgBoxValue = MsgBox("Do you wish the new stage to have" & vbCrLf & "a copy of the data in step " & iFrom & " ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Replicate Data")
                    'Add the new step
                    If fAdd.Button = 0 Then
                        ' Button 0 adds at iFrom; the replicate call gets (iFrom + 1, iFrom),
                        ' mirroring the (iFrom, iFrom + 1) order used for Button 1 below.
                        COData.Cycles(CurrentCycle()).Steps.Add(iFrom)
                        'Replicate data if required
                        If MsgBoxValue = MsgBoxResult.Yes Then
                            'Add the data to the new stage replicating the old
                            COData.Cycles(CurrentCycle()).Steps.StepReplicate(iFrom + 1, iFrom)
                        End If
                    ElseIf fAdd.Button = 1 Then
                        COData.Cycles(CurrentCycle()).Steps.Add(iFrom + 1)
                        'Replicate data if required
                        If MsgBoxValue = MsgBoxResult.Yes Then
                            'Add the data to the new stage replicating the old
                            COData.Cycles(CurrentCycle()).Steps.StepReplicate(iFrom, iFrom + 1)
                        End If
                    End If
                    ' Without replication the new step still needs one interaction entry per
                    ' flowsheet interaction, each created with partner 0 (none), so the
                    ' interaction grid has a cell for it.
                    If MsgBoxValue = MsgBoxResult.No Then
                        For Each oInteraction As InteractionInfo In COData.Interactions
                            COData.Cycles(CurrentCycle()).Steps.Item(iFrom + fAdd.Button).Interactions.Add(oInteraction.BlockPath, 0)
                        Next
                    End If

                    ' iFrom + (1 - Button) is where the original step now sits: for iFrom = 3 and
                    ' Button 0 it is 4, for Button 1 it stays 3, so references from 4 upward shift
                    ' by one in either case.
                    AdjustIntAdd(iFrom, iFrom + (1 - fAdd.Button))

                    CycleDirty(CurrentCycle(), True)
                    PrepareStepTabs(CurrentCycle(), CurrentStep())
                    ' Tabs are zero-based and steps one-based, so iFrom = 3 with Button 1 selects
                    ' step 4 at tab index 3.
                    tbsSteps.SelectedIndex = iFrom + fAdd.Button - 1

                    Cursor = Cursors.Default
                End If
                ' The dialog is closed and disposed whether or not the add went ahead.
                fAdd.Close()
                fAdd.Dispose()
                fAdd = Nothing
            Case "DeleteStep"
                ' DefaultButton2 makes No the default answer to the delete prompt.
                If MsgBox("Do you wish to delete" & vbCrLf & "step " & CurrentStep() & " from cycle " & CurrentCycle() & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Delete Step") = MsgBoxResult.Yes Then
                    Cursor = Cursors.WaitCursor

                    Dim iStep As Integer
                    iStep = CurrentStep()
                    ' Steps are removed before AdjustIntDel runs, so the loops there walk the
                    ' already shortened list.
                    COData.Cycles(CurrentCycle()).Steps.Remove(iStep)

                    System.Windows.Forms.Application.DoEvents()
                    AdjustIntDel(iStep)
                    ' A cycle is never left without steps: deleting the last one adds a fresh
                    ' step, addressed as step 1, with a zero partner for every flowsheet
                    ' interaction.
                    If COData.Cycles(CurrentCycle()).Steps.Count = 0 Then
                        COData.Cycles(CurrentCycle()).Steps.Add(0)
                        For Each oInteraction As InteractionInfo In COData.Interactions
                            COData.Cycles(CurrentCycle()).Steps.Item(1).Interactions.Add(oInteraction.BlockPath, 0)
                        Next
                    End If
                    CycleDirty(CurrentCycle(), True)
                    PrepareStepTabs(CurrentCycle(), CurrentStep())

                    Cursor = Cursors.Default
                End If
        End Select

        ' The variables toolbar follows the Manipulated frame, so it is shown only while that
        ' frame is visible.
        tbrMain_Variables.Visible = fraStep1.Visible
    End Sub
    ''' <summary>
    ''' Dependencies equal to OrigStepIndex become NewStepIndex and those above it rise by one.
    ''' Interaction pairs are handled once, from their later member Y, where 0 &lt; |partner| &lt;
    ''' Y. Example: with three steps, a step inserted after step 2 (Orig = 2, New = 2) moves old
    ''' step 3 to Y = 4 with partner 1; since 1 &lt; Orig, step 1's entry is rewritten to 4.
    ''' </summary>
    Private Sub AdjustIntAdd(ByVal OrigStepIndex As Integer, ByVal NewStepIndex As Integer)
        'Procedure: AdjustIntAdd
        'Purpose:   Step has been added from position OrigStepIndex to NewStepIndex
        '           so change any DependentInt's or Interactions' references pointing
        '           to OrigStepIndex

        Try
            Dim X As Integer, Y As Integer
            With COData.Cycles(CurrentCycle())

                For X = 1 To .Steps.Count
                    If (.Steps.Item(X).StepControls.DependentStep = OrigStepIndex) Then
                        .Steps.Item(X).StepControls.DependentStep = NewStepIndex
                    ElseIf (.Steps.Item(X).StepControls.DependentStep > OrigStepIndex) Then
                        .Steps.Item(X).StepControls.DependentStep = CInt(.Steps.Item(X).StepControls.DependentStep + 1)
                    End If
                Next
                'Now handle the Interactions
                If COData.Interactions.Count > 0 Then
                    For X = 1 To COData.Interactions.Count
                        For Y = 1 To .Steps.Count
                            ' InteractingStep is signed: its absolute value is the partner step
                            ' and its sign is copied to both entries of the pair when they are
                            ' rewritten.
                            If (Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) < Y And Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) <> 0) Then
                                If (Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) = OrigStepIndex) Then
                                    ' A pair whose partner is the moved step is re-pointed at
                                    ' NewStepIndex, and that step's own entry is pointed back at
                                    ' Y.
                                    .Steps.Item(NewStepIndex).Interactions.Item(X).InteractingStep = Sign(.Steps.Item(Y).Interactions.Item(X).InteractingStep) * Y
                                    .Steps.Item(Y).Interactions.Item(X).InteractingStep = Sign(.Steps.Item(Y).Interactions.Item(X).InteractingStep) * NewStepIndex
                                ElseIf (Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) > OrigStepIndex) Then
                                    ' A partner above the insertion point has moved up by one, so
                                    ' its entry at partner + 1 gets Y. Example: pair (3, 5) with
                                    ' Orig = 2, New = 3 ends as steps 4 and 6 pointing at each
                                    ' other.
                                    .Steps.Item(Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) + 1).Interactions.Item(X).InteractingStep = Sign(.Steps.Item(Y).Interactions.Item(X).InteractingStep) * Y
                                    .Steps.Item(Y).Interactions.Item(X).InteractingStep = Sign(.Steps.Item(Y).Interactions.Item(X).InteractingStep) * (Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) + 1)
                                ElseIf (Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) < OrigStepIndex) Then
                                    ' A partner below the insertion point keeps its index, so only
                                    ' its back-pointer is changed to Y.
                                    .Steps.Item(Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep)).Interactions.Item(X).InteractingStep = Sign(.Steps.Item(Y).Interactions.Item(X).InteractingStep) * Y
                                End If
                            End If
                        Next
                    Next
                    ' The pairs are checked and the interaction grid rebuilt only when
                    ' interactions exist; when there are none, only the step dependencies above
                    ' were changed.
                    COData.CheckInteractions(CurrentCycle())
                    BuildInteractions(CurrentCycle())
                End If

            End With
        Catch ex As Exception
            ' Any failure is reported under this procedure's name and swallowed, so the caller
            ' goes on to mark the cycle dirty and rebuild the tabs.
            DisplayError("AdjustIntAdd")
        End Try
    End Sub
    ''' <summary>
    ''' Runs after the step has been removed, so Y and the collection count already use the new
    ''' numbering, while stored partner values still use the old one.
    ''' </summary>
    Private Sub AdjustIntDel(ByVal StepIndex As Integer)
        'Procedure: AdjustIntDel
        'Purpose:   Step @StepIndex has been deleted so change any dependent
        '           interactions.

        Try
            Dim X As Integer, Y As Integer
            With COData.Cycles(CurrentCycle())
                For X = 1 To .Steps.Count
                    With .Steps.Item(X)
                        ' Dependencies are only adjusted for steps that keep their own controls
                        ' (RefStep = 0) and are condition-controlled.
                        If (.RefStep = 0 And .StepControls.Controlled = Controlled.CondControl) Then
                            ' A step that depended on the deleted step loses its dependency and
                            ' falls back to time control; later dependencies drop by one.
                            If (.StepControls.DependentStep = StepIndex) Then
                                .StepControls.DependentStep = 0
                                .StepControls.Controlled = Controlled.TimeControl
                            ElseIf (.StepControls.DependentStep > StepIndex) Then
                                .StepControls.DependentStep = .StepControls.DependentStep - 1
                            End If
                        End If
                    End With
                Next
                'Now handle the Interactions
                If COData.Interactions.Count > 0 Then
                    For X = 1 To COData.Interactions.Count
                        For Y = 1 To .Steps.Count
                            ' Entries whose partner was the deleted step are cleared to 0 (none).
                            If (Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) = StepIndex) Then
                                .Steps.Item(Y).Interactions.Item(X).InteractingStep = 0
                            ElseIf (Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) <= Y And .Steps.Item(Y).Interactions.Item(X).InteractingStep <> 0) Then
                                ' A partner below the deleted step keeps its index, so only its
                                ' back-pointer is reset to Y. Example: pair (1, 4) with step 2
                                ' deleted leaves old step 4 at Y = 3 and sets step 1's entry to 3.
                                If (Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) < StepIndex) Then
                                    .Steps.Item(Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep)).Interactions.Item(X).InteractingStep = Sign(.Steps.Item(Y).Interactions.Item(X).InteractingStep) * Y
                                ElseIf (Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) > StepIndex) Then
                                    ' A partner above the deleted step has moved down by one.
                                    ' Example: pair (4, 5) with step 2 deleted puts old step 5 at
                                    ' Y = 4 with partner 4, so step 3 gets 4 and step 4 gets 3.
                                    .Steps.Item(Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) - 1).Interactions.Item(X).InteractingStep = Sign(.Steps.Item(Y).Interactions.Item(X).InteractingStep) * Y
                                    .Steps.Item(Y).Interactions.Item(X).InteractingStep = Sign(.Steps.Item(Y).Interactions.Item(X).InteractingStep) * (Abs(.Steps.Item(Y).Interactions.Item(X).InteractingStep) - 1)
                                End If
                            End If
                        Next
                    Next
                    COData.CheckInteractions(CurrentCycle())
                    BuildInteractions(CurrentCycle())
                End If
            End With
        Catch ex As Exception
            DisplayError("AdjustIntDel")
        End Try
    End Sub

    Private Sub tbsSteps_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tbsSteps.SelectedIndexChanged
        ' Tab changes made before initialisation are ignored.
        If bInitialise = False Then Exit Sub
        ' bStepUpdate stays True while the step is redrawn, so change handlers such as
        ' optStepControl_CheckedChanged exit instead of writing the values being loaded back into
        ' COData.
        bStepUpdate = True

        DisplayStep(CurrentStep(), CurrentCycle())
        ' When no step or cycle frame is showing, the Control command is raised through the
        ' toolbar handler so the new step opens on its control settings.
        If fraStep0.Visible = False And fraStep1.Visible = False And fraStep2.Visible = False And fraCycle0.Visible = False And fraCycle1.Visible = False Then
            tbrMain_ButtonMenuClick(MIControl, New System.EventArgs)
        End If
        ' The significant-figure count is refreshed after the step is drawn, so it takes effect
        ' the next time the manipulated grid is built.
        GetSigFigValueFromRegistry(lSigFig)
        If lSigFig <= 0 Then lSigFig = 8
        bStepUpdate = False
    End Sub
    ''' <summary>
    ''' Rebuilds the four step views in order; failures in BuildStepOptions, which has no handler of
    ''' its own, are reported here under "DisplayStep".
    ''' </summary>
    Private Sub DisplayStep(ByVal StepNum As Integer, ByVal CycleNum As Integer)
        Try
            BuildStepControl(StepNum, CycleNum)
            BuildManipulated(StepNum, CycleNum)
            BuildInteractions(CycleNum)
            BuildStepOptions(StepNum, CycleNum)
        Catch ex As Exception
            DisplayError("DisplayStep")
        End Try
    End Sub
    Private Sub mnuStepItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuControl.Click, mnuManipulated.Click, mnuInteractions.Click, mnuOther.Click, mnuAddStep.Click, mnuDeleteStep.Click
        ' Each menu item's Tag names the command, as on the toolbar's step menu.
        HandleStepMenuItem(CStr(DirectCast(sender, ToolStripMenuItem).Tag))
    End Sub
    ''' <summary>
    ''' A right-click on the tab strip opens the step context menu at the clicked point.
    ''' </summary>
    Private Sub tbsSteps_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles tbsSteps.MouseDown
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            Me.ContextStep.Show(Me.tbsSteps, eventArgs.X, eventArgs.Y)
        End If
    End Sub

    'Control Frame subroutines
    Private Sub BuildStepControl(ByVal StepNum As Integer, ByVal CycleNum As Integer)
        ' A step with a nonzero RefStep takes its timing from that step, so every control input
        ' below is hidden and only the explanatory label is shown.
        Try
            Dim oTemp As Object
            Dim X As Integer

            With COData.Cycles(CycleNum).Steps.Item(StepNum)
                txtStepName.Text = .Description
                txtStepName.Tag = Nothing
                lblRefInt.Visible = (.RefStep <> 0)
                lblRefInt.Text = "This step is time controlled by step " & .RefStep
                optStepControl_0.Visible = (.RefStep = 0)
                optStepControl_1.Visible = (.RefStep = 0)
                optStepControl_1.Enabled = Not bIsCSS
                optStepControl_2.Visible = (.RefStep = 0)
                optStepControl_2.Enabled = Not bIsCSS
                optStepControl_3.Visible = (.RefStep = 0)
                optStepControl_3.Enabled = Not bIsCSS
                optStepControl_4.Visible = (.RefStep = 0)
                ' Step 1 has no earlier step to depend on, so the dependency option is disabled
                ' there; the dependency list below holds only steps 1 to StepNum - 1.
                optStepControl_4.Enabled = Not StepNum = 1
                lblOther.Enabled = optStepControl_4.Enabled
                cboStepDepend.Enabled = optStepControl_4.Enabled And optStepControl_4.Checked
                txtStepTime.Visible = (.RefStep = 0)
                cboStepTimeUOM.Visible = (.RefStep = 0)
                lblEvent.Visible = (.RefStep = 0)
                cboStepMonVar.Visible = (.RefStep = 0)
                cboStepMonComp.Visible = (.RefStep = 0)
                txtStepMonVarVal.Visible = (.RefStep = 0)
                cboStepMonVarUOM.Visible = (.RefStep = 0)
                cboStepCompVar.Visible = (.RefStep = 0)
                txtStepExp.Visible = (.RefStep = 0)
                lblOther.Visible = (.RefStep = 0)
                cboStepDepend.Visible = (.RefStep = 0)
                ' Pending events are processed so the visibility changes are painted before the
                ' controls are filled.
                System.Windows.Forms.Application.DoEvents()

                If .RefStep = 0 Then
                    With .StepControls
                        ' Controlled codes 0 to 4 map onto the five options; any other code leaves
                        ' the radio buttons as they were.
                        Select Case .Controlled
                            Case 0 : optStepControl_0.Checked = True
                            Case 1 : optStepControl_1.Checked = True
                            Case 2 : optStepControl_2.Checked = True
                            Case 3 : optStepControl_3.Checked = True
                            Case 4 : optStepControl_4.Checked = True
                        End Select
                        With .StepTime
                            txtStepTime.Text = .Value
                            txtStepTime.Tag = Nothing
                            bLoadingComboBox = True
                            LoadValidUOMs(cboStepTimeUOM, ControlContext.Current_Time)
                            cboStepTimeUOM.Text = .Units
                            bLoadingComboBox = False
                        End With
                        If Not bIsCSS Then
                            oTemp = ControlContext.CompareOperator
                            bLoadingComboBox = True
                            LoadValidValues(Me.cboStepMonComp, oTemp)
                            bLoadingComboBox = False
                            oTemp = Nothing
                            cboStepMonComp.Text = .Comparator
                            With .MonitoredVar
                                cboStepMonVar.Tag = Nothing
                                ' An empty or placeholder variable path is shown as "[Undefined]".
                                If (.VarPath <> "" And .VarPath <> "[Undefined]") Then
                                    cboStepMonVar.Text = .VarPath
                                Else
                                    cboStepMonVar.Text = "[Undefined]"
                                End If
                                ' A unit list is only loaded for a defined monitored variable,
                                ' resolved through oFlow, and the stored units are applied only if
                                ' they are valid for that variable.
                                If Not .VarPath = "[Undefined]" Then
                                    oTemp = oFlow.Resolve(.VarPath)
                                    bLoadingComboBox = True
                                    LoadValidUOMs(cboStepMonVarUOM, oTemp)
                                    If ValidUOM(.Units, oTemp) Then cboStepMonVarUOM.Text = .Units
                                    bLoadingComboBox = False
                                    oTemp = Nothing
                                Else
                                    cboStepMonVarUOM.Items.Clear()
                                    cboStepMonVarUOM.Text = ""
                                End If
                                txtStepMonVarVal.Text = .Value
                                txtStepMonVarVal.Tag = Nothing
                                cboStepMonVarUOM.Tag = Nothing
                            End With
                            cboStepCompVar.Tag = Nothing
                            If .ComparedVar <> "" And .ComparedVar <> "[Undefined]" Then
                                cboStepCompVar.Text = .ComparedVar
                            Else
                                cboStepCompVar.Text = "[Undefined]"
                            End If
                            txtStepExp.Text = .Expression
                            txtStepExp.Tag = Nothing
                        Else
                            ' In CSS mode the monitoring and expression fields are blanked, since
                            ' options 1 to 3 are disabled there.
                            cboStepMonVar.Text = ""
                            cboStepMonComp.Text = ""
                            txtStepMonVarVal.Text = ""
                            cboStepMonVarUOM.Text = ""
                            cboStepCompVar.Text = ""
                            txtStepExp.Text = ""
                        End If
                        ' While bDependsUpdate is set the dependency list is left untouched.
                        If Not bDependsUpdate Then
                            cboStepDepend.Items.Clear()
                            cboStepDepend.Items.Add(sNone)
                            ' The list offers sNone and every earlier step; for step 4 it holds
                            ' sNone, 1, 2 and 3.
                            For X = 1 To StepNum - 1
                                cboStepDepend.Items.Add(CStr(X))
                            Next
                            ' A DependentStep of 0 is shown as sNone; otherwise the text is only
                            ' assigned when it differs from what is already shown.
                            If .DependentStep = 0 Then
                                cboStepDepend.Text = sNone
                            Else
                                If Not cboStepDepend.Text = CStr(.DependentStep) Then cboStepDepend.Text = CStr(.DependentStep)
                            End If
                            cboStepDepend.Tag = Nothing
                        End If
                        txtTimeNodes.Text = .StepTimeNodes
                    End With
                    ' The time entry is enabled for option 0, or in CSS mode for any option except
                    ' 4, the dependent-step choice.
                    txtStepTime.Enabled = optStepControl_0.Checked Or (bIsCSS And Not optStepControl_4.Checked)
                    cboStepTimeUOM.Enabled = txtStepTime.Enabled
                    lblEvent.Enabled = Not bIsCSS
                    ' The monitored variable and comparator serve both options 1 and 2, the value
                    ' and units only option 1, the compared variable only option 2 and the
                    ' expression only option 3, all outside CSS mode.
                    cboStepMonVar.Enabled = (optStepControl_1.Checked Or optStepControl_2.Checked) And Not bIsCSS
                    cboStepMonComp.Enabled = cboStepMonVar.Enabled
                    txtStepMonVarVal.Enabled = optStepControl_1.Checked And Not bIsCSS
                    cboStepMonVarUOM.Enabled = txtStepMonVarVal.Enabled
                    cboStepCompVar.Enabled = optStepControl_2.Checked And Not bIsCSS
                    txtStepExp.Enabled = optStepControl_3.Checked And Not bIsCSS
                    cboStepDepend.Enabled = optStepControl_4.Enabled And optStepControl_4.Checked
                End If
                ' The CSS time-node controls appear only in CSS mode for steps with their own
                ' controls, and are disabled when the step depends on another step.
                lblCSS.Visible = (bIsCSS And .RefStep = 0)
                lblTimeNodes.Visible = (bIsCSS And .RefStep = 0)
                txtTimeNodes.Visible = (bIsCSS And .RefStep = 0)
                If bIsCSS Then
                    lblCSS.Enabled = Not optStepControl_4.Checked
                    lblTimeNodes.Enabled = Not optStepControl_4.Checked
                    txtTimeNodes.Enabled = Not optStepControl_4.Checked
                End If
            End With
        Catch ex As Exception
            DisplayError("BuildStepControl")
        End Try
    End Sub

    Private Sub optStepControl_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optStepControl_0.CheckedChanged, optStepControl_1.CheckedChanged, optStepControl_2.CheckedChanged, optStepControl_3.CheckedChanged, optStepControl_4.CheckedChanged
        ' The sender is cast to RadioButton, so this handler serves only the five step-control
        ' options.
        Dim optSender As RadioButton = eventSender
        If bInitialise = False Then Exit Sub
        ' Each option change raises this event on both the cleared and the newly checked button;
        ' only the checked one is handled, and echoes from a step or cycle rebuild are ignored.
        If bStepUpdate Or bCycleUpdate Or Not optSender.Checked Then Exit Sub

        ' The option's name ends in the Controlled code it stands for, 0 to 4.
        COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.Controlled = CInt(Strings.Right(optSender.Name, 1))
        CycleDirty(CurrentCycle(), True)
        bStepUpdate = True
        ' The rebuild runs with bStepUpdate set so the Checked assignments it makes do not
        ' re-enter this handler.
        BuildStepControl(CurrentStep(), CurrentCycle())
        bStepUpdate = False
    End Sub

    ''' <summary>
    ''' A double-click selects the step named by RefStep; tabs are zero-based, so RefStep 2 selects
    ''' index 1.
    ''' </summary>
    Private Sub lblRefInt_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblRefInt.DoubleClick
        ' Shows the step that times this one.
        tbsSteps.SelectedIndex = COData.Cycles(CurrentCycle()).Steps(CurrentStep()).RefStep - 1
    End Sub

    'Manipulated Grid subroutines
    Private Sub BuildManipulated(ByVal StepNum As Integer, ByVal CycleNum As Integer)
        ' bGridInitialise marks the grid as being built while the rows and columns are filled.
        Try
            bGridInitialise = True
            System.Windows.Forms.Application.DoEvents()
            Dim lRow As Integer, lCol As Integer

            With grdManip
                ' The grid is hidden during the build; a step with no manipulated variables exits
                ' here with the grid left hidden.
                .Visible = False
                MIDeleteVariables.Enabled = COData.Cycles(CycleNum).Steps(StepNum).Manipulated.Count > 0

                If COData.Cycles(CycleNum).Steps.Item(StepNum).Manipulated.Count = 0 Then
                    Exit Sub
                End If

                ' One row per variable plus a header row, across seven columns: Variable, Value,
                ' Units, Spec, Ramped, Target and Time.
                lRow = COData.Cycles(CycleNum).Steps.Item(StepNum).Manipulated.Count + 1
                lCol = 7

                ' The old data source and saved layouts are cleared before the new table is bound,
                ' so nothing from the previous step's layout carries over.
                .DataSource = VariantType.Null
                .Layouts.Clear()

                .DataSource = GetUnderlyingDatatable(lRow, lCol)
                .Refresh()
                PresetGrid(grdManip, 1, 1)
                PopulateHeaderRow(CycleNum, StepNum)
                PopulateOtherRows(CycleNum, StepNum)
                ResizeGrid(grdManip)

                ' Row 0 is the header, so row 1 is the first variable and is activated and
                ' selected once the grid is shown.
                .Rows.Item(1).Cells.Item(1).Activate()
                .Visible = True
                .Rows.Item(1).Selected = True

                mnuPasteVariables.Enabled = True
            End With
            bGridInitialise = False
        Catch ex As Exception
            DisplayError("BuildManipulated")
        End Try
    End Sub
    Private Sub PopulateHeaderRow(ByVal CycleNum As Integer, ByVal StepNum As Integer)
        ' The row and column counters are reset so the header cells start at the grid's first
        ' cell.
        ResetRowIndex()
        ResetColumnIndex()
        DecorateCurrentCells(grdManip, "Variable", True)
        DecorateCellsForNextColumn(grdManip, "Value", True)
        DecorateCellsForNextColumn(grdManip, "Units", True)
        DecorateCellsForNextColumn(grdManip, "Spec", True)
        DecorateCellsForNextColumn(grdManip, "Ramped", True)
        DecorateCellsForNextColumn(grdManip, "Target", True)
        ' A time-referenced step shows the time units of the step named by RefStep, since its
        ' timing comes from there.
        If COData.Cycles(CycleNum).Steps.Item(StepNum).RefStep = 0 Then
            DecorateCellsForNextColumn(grdManip, "Time (" & COData.Cycles(CycleNum).Steps(StepNum).StepControls.StepTime.Units & ")", True)
        Else
            DecorateCellsForNextColumn(grdManip, "Time (" & COData.Cycles(CycleNum).Steps.Item(COData.Cycles(CycleNum).Steps.Item(StepNum).RefStep).StepControls.StepTime.Units & ")", True)
        End If
    End Sub
    ''' <summary>
    ''' Each variable starts a new row, and each cell then moves one column to the right. The path,
    ''' Spec and blank cells pass True; values, units, ramp type, target and time pass False.
    ''' </summary>
    Private Sub PopulateOtherRows(ByVal CycleNum As Integer, ByVal StepNum As Integer)
        Dim VariablesForUnits As Object
        For Each oVar As ManipVar In COData.Cycles(CycleNum).Steps.Item(StepNum).Manipulated
            ResetColumnIndex()
            DecorateCellsForNextRow(grdManip, oVar.VarPath, True)
            ' Numeric values are formatted to lSigFig significant figures.
            DecorateCellsForNextColumn(grdManip, ADSIMShared.General.SigFigFormat(lSigFig, oVar.Value), False)
            ' The column just filled is tagged with the current cycle and step as "cycle|step",
            ' for example "2|3".
            grdManip.DisplayLayout.Bands(0).Columns.Item(iCol).Tag = CurrentCycle() & "|" & CurrentStep()
            DecorateCellsForNextColumn(grdManip, oVar.Units, False)
            VariablesForUnits = GetVariablesForUnits()
            CreateUnitsItems(VariablesForUnits)
            grdManip.DisplayLayout.Bands(0).Columns.Item(iCol).Tag = CurrentCycle() & "|" & CurrentStep()
            DecorateCellsForNextColumn(grdManip, oVar.Spec, True)
            ' Ramp type 0 shows as not ramped, 1 as linear and 2 as S-shaped.
            Select Case oVar.RampControls.RampType
                Case 0 : DecorateCellsForNextColumn(grdManip, RAMPLED_NO, False)
                Case 1 : DecorateCellsForNextColumn(grdManip, RAMPLED_LINEAR, False)
                Case 2 : DecorateCellsForNextColumn(grdManip, RAMPLED_S, False)
            End Select
            CreateRampedItems()
            grdManip.DisplayLayout.Bands(0).Columns.Item(iCol).Tag = CurrentCycle() & "|" & CurrentStep()
            ' Unramped variables get blank Target and Time cells; ramped ones show the target
            ' value and the ramp time.
            If oVar.RampControls.RampType = 0 Then 'Step
                DecorateCellsForNextColumn(grdManip, "", True)
            Else 'Final Ramp
                DecorateCellsForNextColumn(grdManip, ADSIMShared.General.SigFigFormat(lSigFig, oVar.RampControls.TargetValue), False)
                grdManip.DisplayLayout.Bands(0).Columns.Item(iCol).Tag = CurrentCycle() & "|" & CurrentStep()
            End If
            If oVar.RampControls.RampType = 0 Then 'Step
                DecorateCellsForNextColumn(grdManip, "", True)
            Else 'Final Ramp
                DecorateCellsForNextColumn(grdManip, ADSIMShared.General.SigFigFormat(lSigFig, oVar.RampControls.RampTime.Value), False)
                grdManip.DisplayLayout.Bands(0).Columns.Item(iCol).Tag = CurrentCycle() & "|" & CurrentStep()
            End If
            ' Events are processed after each row, so the UI stays responsive while long lists
            ' load.
            System.Windows.Forms.Application.DoEvents()
        Next
    End Sub

    'Interactions Grid subroutines
    ''' <summary>
    ''' One row per flowsheet interaction and one column per step; each cell shows the step's
    ''' partner in that interaction and offers the other steps in its list.
    ''' </summary>
    Private Sub BuildInteractions(ByVal CycleNum As Integer)
        Try
            Dim X As Integer, lStep As Integer
            Dim vlCol As Infragistics.Win.ValueList

            With grdInteraction
                .Visible = False
                ' With no flowsheet interactions the grid stays hidden and nothing is built.
                If COData.Interactions.Count = 0 Then Exit Sub

                .DataSource = VariantType.Null
                .Layouts.Clear()
                ' The extra row holds the header and the extra column holds the interaction names,
                ' so cell (X, lStep) belongs to interaction X in step lStep.
                .DataSource = GetUnderlyingDatatable(COData.Interactions.Count + 1, COData.Cycles(CycleNum).Steps.Count + 1)
                .Refresh()
                PresetGrid(grdInteraction, 1, 1)

                DecorateCells(.Rows(0).Cells(0), "Interaction", True)
                For lStep = 1 To COData.Cycles(CycleNum).Steps.Count
                    DecorateCells(.Rows(0).Cells(lStep), "Step " & lStep, True)
                    ' Each step column's value list is reused by name when it exists and is then
                    ' cleared, so rebuilding after steps change does not duplicate entries.
                    If .DisplayLayout.ValueLists.Exists("Step " & lStep) Then
                        vlCol = .DisplayLayout.ValueLists("Step " & lStep)
                    Else
                        vlCol = .DisplayLayout.ValueLists.Add("Step " & lStep)
                    End If
                    vlCol.ValueListItems.Clear()
                    vlCol.ValueListItems.Add(sNone, sNone)
                    ' A step cannot be its own partner, so its list offers sNone and every other
                    ' step; with three steps, step 2 offers sNone, 1 and 3.
                    For X = 1 To COData.Cycles(CycleNum).Steps.Count
                        If X <> lStep Then vlCol.ValueListItems.Add(CStr(X), CStr(X))
                    Next
                    .DisplayLayout.Bands(0).Columns(lStep).ValueList = vlCol
                    .DisplayLayout.Bands(0).Columns(lStep).Style = ColumnStyle.DropDownList
                Next

                For X = 1 To COData.Interactions.Count
                    DecorateCells(.Rows(X).Cells(0), COData.Interactions(X).BlockPath, True)
                    For lStep = 1 To COData.Cycles(CycleNum).Steps.Count
                        With COData.Cycles(CycleNum).Steps(lStep).Interactions(X)
                            ' Cells show the absolute partner step, dropping the sign kept in
                            ' InteractingStep; 0 is shown as sNone.
                            DecorateCells(grdInteraction.Rows(X).Cells(lStep), IIf(.InteractingStep = 0, sNone, CStr(Abs(.InteractingStep))), False)
                        End With
                    Next
                Next
                ResizeGrid(grdInteraction)
                .Visible = True
            End With
        Catch ex As Exception
            DisplayError("BuildInteractions")
        End Try
    End Sub

    'Other Frame subroutines
    Private Sub BuildStepOptions(ByVal StepNum As Integer, ByVal CycleNum As Integer)
        With COData.Cycles(CycleNum).Steps(StepNum).Others
            ' Each Boolean option maps to a checked or unchecked box; this routine has no error
            ' handler, so failures go to its caller.
            chkStepOpt1.CheckState = IIf(.ExecuteScript, CheckState.Checked, CheckState.Unchecked)
            txtStepOpt.Text = .ScriptName
            txtStepOpt.Tag = Nothing
            ' The script name is only editable while the script option is on.
            lblStepOpt.Enabled = .ExecuteScript
            txtStepOpt.Enabled = .ExecuteScript
            chkStepOpt2.CheckState = IIf(.TakeSnapshot, CheckState.Checked, CheckState.Unchecked)
        End With
    End Sub

End Class
