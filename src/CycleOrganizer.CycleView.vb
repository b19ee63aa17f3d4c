' Shows and edits one cycle of the cycle organizer. DisplayCycle copies the cycle's status,
' options and next-cycle choice from COData into the toolbar, menus and option controls, then
' passes the step tabs to PrepareStepTabs. The name box and the option text boxes follow one
' editing pattern: a TextChanged handler stores the owning cycle index in the box's Tag, Escape
' restores the stored value, and Return validates the text, writes it back and marks the cycle
' dirty. Changing the maximum count, the first recorded cycle or the recording interval can raise
' the maximum count. PresetStepTimes fills the ControlContext step durations from the current
' cycle's step controls.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ADSIMShared

Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Fills ControlContext.Step_Time for every step of the current cycle and returns True. If
    ''' anything throws, the error is reported and the function returns False, because the result is
    ''' set to False before the loop. A duration copied from another step is written in that step's
    ''' own units.
    ''' </summary>
    Private Function PresetStepTimes() As Boolean
        Try
            PresetStepTimes = False
            Dim iStep As Integer
            With COData.Cycles(CurrentCycle)
                ' Steps are indexed from 1 to Count, and the same index selects the matching
                ' Step_Time entry.
                For iStep = 1 To .Steps.Count
                    ' Activation is tested per cycle inside the loop, so for an inactive cycle the
                    ' loop still visits every step and zeroes each one.
                    If .TaskControls.Activated Then
                        'Check that step duration is active
                        If .Steps.Item(iStep).StepControls.Controlled = Controlled.TimeControl And Not (.Steps.Item(iStep).Interactions.Present And .Steps.Item(iStep).RefStep <> 0) Then
                            'Active steps are preset to their input time
                            ControlContext.Step_Time(iStep).Value(.Steps.Item(iStep).StepControls.StepTime.Units) = .Steps.Item(iStep).StepControls.StepTime.Value
                        Else
                            'Check is step is linked to another and pick up the duration from the controlling step
                            If Not (.Steps.Item(iStep).StepControls.Controlled = Controlled.TimeControl Or .Steps.Item(iStep).StepControls.Controlled = Controlled.CondControl) And Not (.Steps.Item(iStep).Interactions.Present And .Steps.Item(iStep).RefStep <> 0) Then
                                'Inactive steps are set to zero
                                If .Steps.Item(iStep).StepControls.Controlled = Controlled.TimeControl Then
                                    ControlContext.Step_Time(iStep).Value(.Steps.Item(iStep).StepControls.StepTime.Units) = .Steps.Item(iStep).StepControls.StepTime.Value
                                Else
                                    'Steps with Controlled = 1,2,3 are set to zero
                                    ControlContext.Step_Time(iStep).Value = 0
                                End If
                            Else
                                ' A condition-controlled step whose link test fails takes the
                                ' duration of its DependentStep, but only when that step is
                                ' time-controlled; otherwise it gets zero. The link test here uses
                                ' PresentP(iStep).
                                If .Steps.Item(iStep).StepControls.Controlled = Controlled.CondControl And Not (.Steps.Item(iStep).Interactions.PresentP(iStep) And .Steps.Item(iStep).RefStep <> 0) Then
                                    ' For example, if step 3 has DependentStep = 1 and step 1 is
                                    ' time-controlled with a time of 20, then Step_Time(3) is set
                                    ' to 20 in step 1's units.
                                    If .Steps(.Steps.Item(iStep).StepControls.DependentStep).StepControls.Controlled = Controlled.TimeControl Then
                                        ControlContext.Step_Time(iStep).Value(.Steps.Item(.Steps.Item(iStep).StepControls.DependentStep).StepControls.StepTime.Units) = .Steps.Item(.Steps.Item(iStep).StepControls.DependentStep).StepControls.StepTime.Value
                                    Else
                                        ControlContext.Step_Time(iStep).Value = 0
                                    End If
                                Else
                                    ' A step linked through interactions to a nonzero RefStep
                                    ' copies the referenced step's duration, again only when that
                                    ' step is time-controlled. If Present is false at this point,
                                    ' nothing is written for this step.
                                    If .Steps.Item(iStep).Interactions.Present() And .Steps.Item(iStep).RefStep <> 0 Then
                                        If .Steps.Item(.Steps.Item(iStep).RefStep).StepControls.Controlled = Controlled.TimeControl Then
                                            ControlContext.Step_Time(iStep).Value(.Steps.Item(.Steps.Item(iStep).RefStep).StepControls.StepTime.Units) = .Steps.Item(.Steps.Item(iStep).RefStep).StepControls.StepTime.Value
                                        Else
                                            ControlContext.Step_Time(iStep).Value = 0
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        'inactive Cycles are set to zero overall
                        ControlContext.Step_Time(iStep).Value = 0
                    End If
                Next iStep
            End With
            ' Reached only after every step in the loop has been handled without an exception.
            PresetStepTimes = True
            Exit Function
        Catch ex As Exception
            ' The caller sees False here from the assignment made at the start of the Try.
            General.DisplayError("PresetStepTimes")
        End Try
    End Function


    ''' <summary>
    ''' Redisplays the cycle only once initialisation is complete. bCycleUpdate is held True only
    ''' while DisplayCycle runs. DisplayCycle handles its own exceptions, so the reset line is still
    ''' reached when the display fails.
    ''' </summary>
    Private Sub tbsCycles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbsCycles.SelectedIndexChanged
        If Not bInitialise Then Exit Sub
        bCycleUpdate = True
        DisplayCycle(CurrentCycle, CurrentStep)
        bCycleUpdate = False

    End Sub

    ''' <summary>
    ''' Loads every cycle-level control from COData.Cycles(ActiveCycle) and finishes with
    ''' PrepareStepTabs, which receives ActiveStep.
    ''' </summary>
    Private Sub DisplayCycle(ByVal ActiveCycle As Integer, ByVal ActiveStep As Integer)
        Try

            'Reflect the generated state of the cycle on the toolbar button if exists

            If COData.Cycles(ActiveCycle).TaskControls.Activated And COData.Cycles(ActiveCycle).TaskControls.Generated Then
                ' A cycle counts as active only when it is both activated and generated. In that
                ' case both menus offer deactivation.
                stbMain_Active.Text = "Cycle Active"
                stbMain_Active.Image = imgProgress.Images("LeafGood")
                MIActivate.Text = "Deactivate Cycle"
                MIActivate.Enabled = True
                mnuActivate.Text = "Deactivate Cycle"
                mnuActivate.Enabled = True

            Else
                ' In every other state the leaf image shows bad and both menus offer activation.
                ' Activation is enabled only for a generated cycle; a cycle that has not been
                ' generated prompts for generation, and its activate items are disabled.
                stbMain_Active.Image = imgProgress.Images("LeafBad")
                MIActivate.Text = "Activate Cycle"
                mnuActivate.Text = "Activate Cycle"
                If COData.Cycles(ActiveCycle).TaskControls.Generated Then
                    stbMain_Active.Text = "Cycle Inactive"
                    MIActivate.Enabled = True
                    mnuActivate.Enabled = True
                Else
                    stbMain_Active.Text = "Generate Cycle"
                    MIActivate.Enabled = False
                    mnuActivate.Enabled = False

                End If
            End If

            'Cycle name
            Dim iStep As Integer
            ' Each box is filled first and its Tag cleared afterwards. Setting Text raises
            ' TextChanged, which marks the box as edited, so clearing Tag keeps the displayed
            ' value from counting as a pending user edit.
            With txtCycleName
                If Not .Visible Then .Visible = True
                .Text = COData.Cycles(ActiveCycle).Description
                .Tag = Nothing
            End With
            'Cycle options
            With txtCycleOption_0
                .Text = CStr(COData.Cycles(ActiveCycle).CycleControls.MaxCycles)
                .Tag = Nothing
            End With
            With txtCycleOption_1
                .Text = CStr(COData.Cycles(ActiveCycle).CycleControls.RecordIni)
                .Tag = Nothing
            End With
            With txtCycleOption_2
                .Text = CStr(COData.Cycles(ActiveCycle).CycleControls.RecordFreq)
                .Tag = Nothing
            End With
            If COData.Cycles(ActiveCycle).CycleControls.TakeSnapshot Then
                chkCycleOption_0.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                chkCycleOption_0.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If COData.Cycles(ActiveCycle).CycleControls.ConvTest Then
                chkCycleOption_1.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                chkCycleOption_1.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            With txtCycleOption_3
                ' The tolerance passes through CDec before CStr, so it is shown as a plain decimal
                ' and not in exponent notation.
                .Text = CStr(CDec(COData.Cycles(ActiveCycle).CycleControls.ConvTol))
            End With
            ' The tolerance label and text box are enabled only while the convergence test is
            ' switched on.
            With lblCycleOption_3
                .Enabled = COData.Cycles(ActiveCycle).CycleControls.ConvTest
            End With
            txtCycleOption_3.Enabled = lblCycleOption_3.Enabled

            ' The CSS switch is shown only when bIsCSS is set. Its state comes from oFlow.Global
            ' and not from the cycle.
            chkCycleOption_2.Visible = bIsCSS
            If bIsCSS Then
                If oFlow.Global.CSSModelSwitchOn.Value Then
                    chkCycleOption_2.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    chkCycleOption_2.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
            End If
            If COData.Cycles(ActiveCycle).CycleControls.ControlsReporting Then
                chkCycleOption_3.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                chkCycleOption_3.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            'Next cycle options
            With cboCycleOption
                ' The next-cycle list is rebuilt on each display: sNone first, then every cycle
                ' number except the shown one. For example, with four cycles and cycle 2 shown,
                ' the items are sNone, 1, 3, 4. A NextCycle of 0 is shown as sNone.
                .Items.Clear()
                .Items.Add(sNone)
                For iStep = 1 To COData.Cycles.Count
                    If iStep <> ActiveCycle Then
                        .Items.Add(CStr(iStep))
                    End If
                Next
                .Text = CStr(IIf(COData.Cycles(ActiveCycle).CycleControls.NextCycle = 0, sNone, CStr(COData.Cycles(ActiveCycle).CycleControls.NextCycle)))

            End With

            With chkCycleOption_4
                .CheckState = IIf(COData.Cycles(ActiveCycle).CycleControls.IsStartingCycle, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
                ' The starting-cycle box can only be changed while a next cycle is selected.
                .Enabled = cboCycleOption.Text <> sNone
            End With

            'Steps
            PrepareStepTabs(ActiveCycle, ActiveStep)


            Exit Sub
        Catch ex As Exception
            General.DisplayError("DisplayCycle")
        End Try

    End Sub

    Private Sub tbsCycles_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbsCycles.MouseDown

        ' A right click opens the cycle context menu at the click point, with coordinates relative
        ' to the tab strip.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ContextCycle.Show(tbsCycles, e.X, e.Y)

        End If

    End Sub

    ''' <summary>
    ''' One handler serves all five menu items. Each item's Tag string tells HandleCycleMenuItem
    ''' which action to run. DirectCast throws if the sender is not a ToolStripMenuItem.
    ''' </summary>
    Private Sub mnuCycleItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOptions.Click, mnuNew.Click, mnuGenerate.Click, mnuActivate.Click, mnuDeleteCycle.Click
        Dim sender_mnu As ToolStripMenuItem
        sender_mnu = DirectCast(sender, ToolStripMenuItem)
        HandleCycleMenuItem(CStr(sender_mnu.Tag))
    End Sub

    Private Sub txtCycleName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycleName.TextChanged
        If Not bInitialise Then Exit Sub
        ' Records which cycle the pending edit belongs to, so the commit goes to that cycle even
        ' if CurrentCycle changes before Return or Leave.
        txtCycleName.Tag = CurrentCycle

    End Sub

    ''' <summary>
    ''' Acts only while an edit is pending. Escape restores the stored description, and Return
    ''' stores the trimmed text; both then clear the pending mark.
    ''' </summary>
    Private Sub txtCycleName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCycleName.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim iCycle As Integer
        With txtCycleName
            If .Tag IsNot Nothing Then
                iCycle = CInt(.Tag)
                If KeyAscii = System.Windows.Forms.Keys.Escape Then
                    .Text = COData.Cycles(iCycle).Description
                    .Tag = Nothing
                    KeyAscii = 0
                ElseIf KeyAscii = System.Windows.Forms.Keys.Return Then
                    ' Option Compare Text makes this comparison ignore case, so a rename that only
                    ' changes letter case is not stored.
                    If COData.Cycles(iCycle).Description <> Trim(.Text) Then
                        COData.Cycles(iCycle).Description = Trim(.Text)
                        ' The description is stored and the edited cycle is marked dirty only when
                        ' the trimmed text really differs.
                        CycleDirty(iCycle, False)
                        .SelectAll()
                    End If
                    .Tag = Nothing
                    KeyAscii = 0
                End If
            End If
        End With
        ' A consumed key is replaced by Chr(0) and marked handled, so Escape and Return do not
        ' reach the text box. Every other key passes through unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtCycleName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycleName.Leave
        ' Leaving the box commits the edit by simulating Enter. Keys.Enter and Keys.Return share
        ' the same code, so the Return branch runs. With no pending edit the Tag is Nothing and
        ' nothing happens.
        txtCycleName_KeyPress(txtCycleName, New System.Windows.Forms.KeyPressEventArgs(Chr(System.Windows.Forms.Keys.Enter)))

    End Sub

    Private Sub txtCycleOption_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycleOption_3.TextChanged, txtCycleOption_2.TextChanged, txtCycleOption_1.TextChanged, txtCycleOption_0.TextChanged
        If Not bInitialise Then Exit Sub
        'This is needed to set the change flag
        Dim objText As TextBox
        objText = DirectCast(eventSender, TextBox)
        ' All four option boxes share this marker. The cycle index is stored as a string and read
        ' back with CInt when the edit is committed.
        objText.Tag = CStr(CurrentCycle)

    End Sub

    ''' <summary>
    ''' Commits or cancels an edit of the maximum cycle count, then keeps the count aligned with the
    ''' recording settings.
    ''' </summary>
    Private Sub txtCycleOption0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCycleOption_0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim iCycle As Integer, MaxCycles As Integer, RecordIni As Integer, RecordFreq As Integer, iCycles As Integer
        Dim bChanged As Boolean
        With txtCycleOption_0
            ' Escape and Return act only while an edit is pending; with no pending edit, both keys
            ' pass to the text box.
            If KeyAscii = System.Windows.Forms.Keys.Escape And .Tag IsNot Nothing Then
                iCycle = CInt(.Tag)
                .Text = CStr(COData.Cycles(iCycle).CycleControls.MaxCycles)
                .Tag = Nothing
                KeyAscii = 0
            ElseIf KeyAscii = System.Windows.Forms.Keys.Return And .Tag IsNot Nothing Then
                iCycle = CInt(.Tag)
                ' Text that is not numeric is refused and the stored value is shown again. The
                ' pending mark is cleared below in every Return case.
                If Not IsNumeric(.Text) Then
                    MsgBox("The value entered was not" & vbNewLine & "a positive integer or real." & vbNewLine + vbNewLine & "Original value restored.", MsgBoxStyle.Exclamation, "Cycle Options")
                    .Text = CStr(COData.Cycles(iCycle).CycleControls.MaxCycles)
                ElseIf CDbl(.Text) <= 0 Or CDbl(.Text) > Integer.MaxValue Or InStr(1, .Text, ".") Or InStr(1, .Text, ",") Then
                    MsgBox("The value entered was not" & vbNewLine & "a positive integer." & vbNewLine + vbNewLine & "Original value restored.", MsgBoxStyle.Exclamation, "Cycle Options")
                    .Text = CStr(COData.Cycles(iCycle).CycleControls.MaxCycles)
                Else
                    bChanged = False
                    ' Later steps run only when the value really changed, so re-entering the same
                    ' number has no effect.
                    If COData.Cycles(iCycle).CycleControls.MaxCycles <> CInt(.Text) Then
                        COData.Cycles(iCycle).CycleControls.MaxCycles = CInt(.Text)
                        .SelectAll()
                        bChanged = True
                    End If
                    If bChanged Then
                        'MaxCycles is modified to ensure that the last cycle is recorded
                        MaxCycles = COData.Cycles(iCycle).CycleControls.MaxCycles
                        RecordIni = COData.Cycles(iCycle).CycleControls.RecordIni
                        RecordFreq = COData.Cycles(iCycle).CycleControls.RecordFreq
                        ' iCycles is the span from the first recorded cycle to the maximum. If
                        ' MaxCycles is below RecordIni, the span is negative; VB's Mod then gives
                        ' zero or a negative result, so no adjustment is made.
                        iCycles = COData.Cycles(iCycle).CycleControls.MaxCycles - COData.Cycles(iCycle).CycleControls.RecordIni
                        If iCycles Mod RecordFreq > 0 Then
                            'MaxCycles need to be adjusted
                            MaxCycles = RecordIni + (RecordFreq * ((iCycles \ RecordFreq) + 1))
                            COData.Cycles(iCycle).CycleControls.MaxCycles = MaxCycles
                            .Text = CStr(MaxCycles)
                            oApp.Msg(" ")
                            oApp.Msg("The maximum number of cycles has been modified")
                            oApp.Msg("to " & CStr(MaxCycles) & " to ensure the last cycle is recorded.")
                        End If
                        ' For a generated cycle, the possibly adjusted maximum goes straight into
                        ' ControlContext and is stored. Otherwise the cycle is only marked dirty.
                        If COData.Cycles(iCycle).TaskControls.Generated Then
                            ControlContext.MaxCycles.Value = MaxCycles
                            COData.StoreData(ControlContext)
                        Else
                            'Mark the changes
                            CycleDirty(iCycle, False)
                        End If
                    End If
                End If
                .Tag = Nothing
                KeyAscii = 0
            End If
        End With
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Handles the first recorded cycle with the same validation as the maximum count, then
    ''' realigns the maximum. Unlike the maximum, this change is never pushed to ControlContext; it
    ''' is only marked dirty.
    ''' </summary>
    Private Sub txtCycleOption1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCycleOption_1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim iCycle As Integer, MaxCycles As Integer, RecordIni As Integer, RecordFreq As Integer, iCycles As Integer
        Dim bChanged As Boolean
        With txtCycleOption_1
            If KeyAscii = System.Windows.Forms.Keys.Escape And .Tag IsNot Nothing Then
                iCycle = CInt(.Tag)
                .Text = CStr(COData.Cycles(iCycle).CycleControls.RecordIni)
                .Tag = Nothing
                KeyAscii = 0
            ElseIf KeyAscii = System.Windows.Forms.Keys.Return And .Tag IsNot Nothing Then
                iCycle = CInt(.Tag)
                If Not IsNumeric(.Text) Then
                    MsgBox("The value entered was not" & vbNewLine & "a positive integer or real." & vbNewLine + vbNewLine & "Original value restored.", MsgBoxStyle.Exclamation, "Cycle Options")
                    .Text = CStr(COData.Cycles(iCycle).CycleControls.RecordIni)
                ElseIf CDbl(.Text) <= 0 Or CDbl(.Text) > Integer.MaxValue Or InStr(1, .Text, ".") Or InStr(1, .Text, ",") Then
                    MsgBox("The value entered was not" & vbNewLine & "a positive integer." & vbNewLine + vbNewLine & "Original value restored.", MsgBoxStyle.Exclamation, "Cycle Options")
                    .Text = CStr(COData.Cycles(iCycle).CycleControls.RecordIni)
                Else
                    bChanged = False
                    If COData.Cycles(iCycle).CycleControls.RecordIni <> CInt(.Text) Then
                        COData.Cycles(iCycle).CycleControls.RecordIni = CInt(.Text)
                        .SelectAll()
                        bChanged = True
                    End If
                    If bChanged Then
                        'MaxCycles is modified to ensure that the last cycle is recorded
                        MaxCycles = COData.Cycles(iCycle).CycleControls.MaxCycles
                        RecordIni = COData.Cycles(iCycle).CycleControls.RecordIni
                        RecordFreq = COData.Cycles(iCycle).CycleControls.RecordFreq
                        iCycles = COData.Cycles(iCycle).CycleControls.MaxCycles - COData.Cycles(iCycle).CycleControls.RecordIni
                        ' If the maximum is no longer aligned, it is rounded up with the same
                        ' formula used for the maximum-count edit.
                        If iCycles Mod RecordFreq > 0 Then
                            'MaxCycles need to be adjusted
                            MaxCycles = RecordIni + (RecordFreq * ((iCycles \ RecordFreq) + 1))
                            COData.Cycles(iCycle).CycleControls.MaxCycles = MaxCycles
                            txtCycleOption_0.Text = CStr(MaxCycles)
                            ' The maximum box is refreshed with the adjusted value. Its Tag is
                            ' cleared so the refresh is not treated as a pending edit of that box.
                            txtCycleOption_0.Tag = Nothing
                            oApp.Msg(" ")
                            oApp.Msg("The maximum number of cycles has been modified")
                            oApp.Msg("to " & CStr(MaxCycles) & " to ensure the last cycle is recorded.")
                        End If
                        'Mark the changes
                        CycleDirty(iCycle, False)
                    End If
                End If
                .Tag = Nothing
                KeyAscii = 0
            End If
        End With
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Handles the recording interval. Validation requires a positive integer, so an interval
    ''' entered here is never zero when it is used as the Mod divisor.
    ''' </summary>
    Private Sub txtCycleOption2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCycleOption_2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim iCycle As Integer, MaxCycles As Integer, RecordIni As Integer, RecordFreq As Integer, iCycles As Integer
        Dim bChanged As Boolean
        With txtCycleOption_2
            If KeyAscii = System.Windows.Forms.Keys.Escape And .Tag IsNot Nothing Then
                iCycle = CInt(.Tag)
                .Text = CStr(COData.Cycles(iCycle).CycleControls.RecordFreq)
                .Tag = Nothing
                KeyAscii = 0
            ElseIf KeyAscii = System.Windows.Forms.Keys.Return And .Tag IsNot Nothing Then
                iCycle = CInt(.Tag)
                If Not IsNumeric(.Text) Then
                    MsgBox("The value entered was not" & vbNewLine & "a positive integer or real." & vbNewLine + vbNewLine & "Original value restored.", MsgBoxStyle.Exclamation, "Cycle Options")
                    .Text = CStr(COData.Cycles(iCycle).CycleControls.RecordFreq)
                ElseIf CDbl(.Text) <= 0 Or CDbl(.Text) > Integer.MaxValue Or InStr(1, .Text, ".") Or InStr(1, .Text, ",") Then
                    MsgBox("The value entered was not" & vbNewLine & "a positive integer." & vbNewLine + vbNewLine & "Original value restored.", MsgBoxStyle.Exclamation, "Cycle Options")
                    .Text = CStr(COData.Cycles(iCycle).CycleControls.RecordFreq)
                Else
                    bChanged = False
                    If COData.Cycles(iCycle).CycleControls.RecordFreq <> CInt(.Text) Then
                        COData.Cycles(iCycle).CycleControls.RecordFreq = CInt(.Text)
                        .SelectAll()
                        bChanged = True
                    End If
                    If bChanged Then
                        'MaxCycles is modified to ensure that the last cycle is recorded
                        MaxCycles = COData.Cycles(iCycle).CycleControls.MaxCycles
                        RecordIni = COData.Cycles(iCycle).CycleControls.RecordIni
                        RecordFreq = COData.Cycles(iCycle).CycleControls.RecordFreq
                        iCycles = COData.Cycles(iCycle).CycleControls.MaxCycles - COData.Cycles(iCycle).CycleControls.RecordIni
                        ' For example, with MaxCycles 21 and RecordIni 1, an interval of 4 leaves
                        ' 20 Mod 4 = 0 and no change. An interval of 3 gives 20 Mod 3 = 2, so
                        ' MaxCycles = 1 + 3 * (6 + 1) = 22.
                        If iCycles Mod RecordFreq > 0 Then
                            'MaxCycles need to be adjusted
                            MaxCycles = RecordIni + (RecordFreq * ((iCycles \ RecordFreq) + 1))
                            COData.Cycles(iCycle).CycleControls.MaxCycles = MaxCycles
                            txtCycleOption_0.Text = CStr(MaxCycles)
                            txtCycleOption_0.Tag = Nothing
                            oApp.Msg(" ")
                            oApp.Msg("The maximum number of cycles has been modified")
                            oApp.Msg("to " & CStr(MaxCycles) & " to ensure the last cycle is recorded.")
                        End If
                        'Mark the changes
                        CycleDirty(iCycle, False)
                    End If
                End If
                .Tag = Nothing
                KeyAscii = 0
            End If
        End With
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
