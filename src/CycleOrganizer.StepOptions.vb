' Event handlers on the CycleOrganizer control that write edits to the current step's options back
' into the COData cycle model. A change of step-time unit converts the step time through its base
' unit. It does the same for the ramp times of this step and of every step whose root dependency
' is this step, then rebuilds the manipulated grid. Two check boxes set script and snapshot flags.
' The time-nodes box holds its pending edit in Tag, commits on Enter or on leaving, and restores
' on Escape. Each handler ignores events until bInitialise is set, and marks the cycle dirty
' through CycleDirty.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Infragistics.Win.UltraWinGrid
Imports System.Windows.Forms
Imports ADSIMShared

Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

    Private Sub cboStepTimeUOM_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStepTimeUOM.SelectedIndexChanged

        ' Events raised while bLoadingComboBox is set are ignored, so filling the unit list does
        ' not trigger a conversion.
        If bInitialise = False Then
            Exit Sub
        ElseIf bLoadingComboBox = True Then
            Exit Sub
        End If

        Try
            With cboStepTimeUOM
                ' Under Option Compare Text this comparison ignores case, so picking a unit that
                ' differs only in case from the stored one converts nothing.
                If .Text <> COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.Units Then
                    Dim amv As ManipVar
                    Dim ctr As Integer
                    ' oVarContext is late-bound under Option Strict Off; only its
                    ' ConvertToBaseUOM, ConvertFromBaseUOM and GetPath members are used.
                    Dim oVarContext As Object
                    'Update the value in the model config control
                    If bIsCSS = False Then
                        ' The Current_Time variable under the control's path supplies the unit
                        ' conversions; it comes from AMCurrentVars normally and from oFlow when
                        ' bIsCSS is set.
                        oVarContext = AMCurrentVars.Resolve(ControlContext.GetPath & ".Current_Time")
                        ' The value goes old unit to base unit to new unit, e.g. 2 in a unit worth
                        ' 60 base units becomes 120 in base, then 120 if the new unit is the base.
                        ' The stored Units still holds the old unit here, because it is only
                        ' overwritten further down.
                        COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.Value = oVarContext.ConvertFromBaseUOM(oVarContext.ConvertToBaseUOM(COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.Value, COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.Units), .Text)
                        COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.BaseUOM = AMCurrentVars.GetBaseUOM(oVarContext.GetPath)
                        COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.UOMMult = AMCurrentVars.GetUOMMultiplier(oVarContext.GetPath, .Text)
                        COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.UOMOffset = AMCurrentVars.GetUOMOffset(oVarContext.GetPath, .Text)
                    Else
                        oVarContext = oFlow.Resolve(ControlContext.GetPath & ".Current_Time")
                        COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.Value = oVarContext.ConvertFromBaseUOM(oVarContext.ConvertToBaseUOM(COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.Value, COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.Units), .Text)
                        COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.BaseUOM = GetBaseUOM(ControlContext, oVarContext.GetPath)
                        COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.UOMMult = GetUOMMultiplier(ControlContext, oVarContext.GetPath, .Text)
                        COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.UOMOffset = GetUOMOffset(ControlContext, oVarContext.GetPath, .Text)
                    End If
                    'Update the UOM for all ramp times during this step, and the ramp times during
                    'all dependent steps
                    For Each amv In COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated
                        ' Ramp times of zero or less keep their value and only take the new unit
                        ' label, while positive ones are converted from the ramp's own old unit.
                        ' Every ramp also takes the step time's BaseUOM, multiplier and offset.
                        If amv.RampControls.RampTime.Value > 0 Then amv.RampControls.RampTime.Value = oVarContext.ConvertFromBaseUOM(oVarContext.ConvertToBaseUOM(amv.RampControls.RampTime.Value, amv.RampControls.RampTime.Units), .Text)
                        amv.RampControls.RampTime.Units = .Text
                        amv.RampControls.RampTime.BaseUOM = COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.BaseUOM
                        amv.RampControls.RampTime.UOMMult = COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.UOMMult
                        amv.RampControls.RampTime.UOMOffset = COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.UOMOffset
                    Next amv
                    ' Step 1 is skipped. Each later step whose root dependency is the current step
                    ' gets its ramps converted the same way, and its step time takes the unit and
                    ' the already converted value of the current step.
                    For ctr = 2 To COData.Cycles(CurrentCycle).Steps.Count
                        If COData.RootStepDependency(CurrentCycle, ctr) = CurrentStep Then
                            For Each amv In COData.Cycles(CurrentCycle).Steps(ctr).Manipulated
                                If amv.RampControls.RampTime.Value > 0 Then amv.RampControls.RampTime.Value = oVarContext.ConvertFromBaseUOM(oVarContext.ConvertToBaseUOM(amv.RampControls.RampTime.Value, amv.RampControls.RampTime.Units), .Text)
                                amv.RampControls.RampTime.Units = .Text
                                amv.RampControls.RampTime.BaseUOM = COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.BaseUOM
                                amv.RampControls.RampTime.UOMMult = COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.UOMMult
                                amv.RampControls.RampTime.UOMOffset = COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.UOMOffset
                            Next amv
                            COData.Cycles(CurrentCycle).Steps(ctr).StepControls.StepTime.Units = .Text
                            ' The value is copied, not converted, so dependent steps end up with
                            ' exactly the current step's time.
                            COData.Cycles(CurrentCycle).Steps(ctr).StepControls.StepTime.Value = COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.Value
                        End If
                    Next ctr


                    ' The unit is set last, so every conversion above read the previous unit.
                    COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.Units = .Text
                    txtStepTime.Text = COData.Cycles(CurrentCycle).Steps(CurrentStep).StepControls.StepTime.Value
                    'Rebuild the manipulated variables grid
                    BuildManipulated(CurrentStep, CurrentCycle)

                    'Release the object
                    oVarContext = Nothing
                    'mark dirty
                    CycleDirty(CurrentCycle, False)
                End If
            End With
        Catch ex As Exception
            ' An exception leaves any updates already made in place and skips the grid rebuild and
            ' the dirty flag.
            DisplayError("cboStepTimeUOM_Click")
        End Try
    End Sub
    Private Sub chkStepOpt1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkStepOpt1.CheckStateChanged
        If bInitialise = False Then
            Exit Sub
        ElseIf bStepUpdate = True Or bCycleUpdate = True Then
            Exit Sub
        End If

        ' CheckState is stored as a number under Option Strict Off, so Indeterminate is nonzero
        ' and counts as true here, unlike the Checked comparison used for the snapshot option.
        COData.Cycles(CurrentCycle).Steps(CurrentStep).Others.ExecuteScript = chkStepOpt1.CheckState

        'Perform any updates
        CycleDirty(CurrentCycle, True)
        ' The script label and text box are usable only while ExecuteScript is true.
        lblStepOpt.Enabled = COData.Cycles(CurrentCycle).Steps(CurrentStep).Others.ExecuteScript
        txtStepOpt.Enabled = lblStepOpt.Enabled
    End Sub
    Private Sub chkStepOpt2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkStepOpt2.CheckStateChanged
        If bInitialise = False Then
            Exit Sub
        ElseIf bStepUpdate = True Or bCycleUpdate = True Then
            Exit Sub
        End If

        COData.Cycles(CurrentCycle).Steps(CurrentStep).Others.TakeSnapshot = (chkStepOpt2.CheckState = System.Windows.Forms.CheckState.Checked)

        'Perform any updates
        CycleDirty(CurrentCycle, False)
    End Sub
    Private Sub txtTimeNodes_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTimeNodes.TextChanged
        If bInitialise = False Then Exit Sub

        ' Tag records the step being edited, e.g. "3|5" for cycle 3 step 5. A later commit then
        ' goes to that step even if the current step has changed, and a non-empty Tag marks a
        ' pending edit.
        txtTimeNodes.Tag = CurrentCycle & "|" & CurrentStep
    End Sub
    Private Sub txtTimeNodes_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtTimeNodes.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Try
            Dim lCurStep As Integer
            Dim lCurCycle As Integer
            Dim varPos As Integer
            Dim ctr As Integer

            With txtTimeNodes
                ' With no pending edit every key passes through untouched.
                If Not .Tag Is Nothing Then
                    ' For "3|5", varPos is 2, Left gives "3" and Mid from position 3 gives "5".
                    varPos = InStr(1, .Tag, "|", CompareMethod.Text)
                    lCurCycle = CInt(Strings.Left(.Tag, varPos - 1))
                    lCurStep = CInt(Mid(.Tag, varPos + 1))
                    Select Case KeyAscii
                        ' Key codes are compared with Keys values because Escape (27) and Return
                        ' (13) match their character codes.
                        Case System.Windows.Forms.Keys.Escape
                            ' Escape puts back the stored count and drops the pending edit.
                            .Text = COData.Cycles(lCurCycle).Steps(lCurStep).StepControls.StepTimeNodes
                            .Tag = Nothing
                            KeyAscii = 0
                        Case System.Windows.Forms.Keys.Return
                            ' Only whole numbers are accepted: "12" and "-4" pass this test, while
                            ' "1.5" and "1,000" are rejected. Negative values are caught by the
                            ' next check.
                            If IsNumeric(.Text) And (InStr(1, .Text, ",", CompareMethod.Text) = 0 And InStr(1, .Text, ".", CompareMethod.Text) = 0) Then
                                If CInt(.Text) >= 0 Then
                                    If COData.Cycles(lCurCycle).Steps(lCurStep).StepControls.StepTimeNodes = CInt(.Text) Then KeyAscii = 0
                                    COData.Cycles(lCurCycle).Steps(lCurStep).StepControls.StepTimeNodes = CInt(.Text)

                                    With COData.Cycles(lCurCycle)
                                        ' The scan runs from step 2 upward. A step with a nonzero
                                        ' RefStep copies its referenced step's count, and a
                                        ' conditionally controlled step with a nonzero
                                        ' DependentStep copies that step's count. Ascending order
                                        ' lets a copy pick up a lower-numbered step already
                                        ' updated in this pass.
                                        For ctr = 2 To .Steps.Count
                                            With .Steps(ctr)
                                                If .RefStep Then
                                                    .StepControls.StepTimeNodes = COData.Cycles(lCurCycle).Steps(.RefStep).StepControls.StepTimeNodes
                                                ElseIf (.StepControls.Controlled = Controlled.CondControl) And .StepControls.DependentStep Then
                                                    .StepControls.StepTimeNodes = COData.Cycles(lCurCycle).Steps(.StepControls.DependentStep).StepControls.StepTimeNodes
                                                End If
                                            End With
                                        Next
                                    End With

                                    'Notify the workspace that it is dirty
                                    CycleDirty(lCurCycle, False)
                                    ' Selecting all lets the next typing replace the committed
                                    ' value.
                                    .SelectAll()
                                Else
                                    MsgBox("The time value must be >= 0", MsgBoxStyle.Exclamation, "Step Time Nodes")
                                    .Text = COData.Cycles(lCurCycle).Steps(lCurStep).StepControls.StepTimeNodes
                                End If
                            Else
                                MsgBox("The value you have entered" & vbCrLf & "is not an integer.", MsgBoxStyle.Exclamation, "Step Time Nodes")
                                .Text = COData.Cycles(lCurCycle).Steps(lCurStep).StepControls.StepTimeNodes
                            End If
                            ' Every Enter, valid or not, ends the pending edit and is swallowed.
                            .Tag = Nothing
                            KeyAscii = 0
                    End Select
                End If
            End With
            ' Setting Handled stops the text box from also processing a swallowed Escape or Enter.
            eventArgs.KeyChar = Chr(KeyAscii)
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch ex As Exception
            DisplayError("txtTimeNodes_KeyPress")
        End Try
    End Sub
    Private Sub txtTimeNodes_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTimeNodes.Leave
        ' Leaving the box acts as pressing Enter, so a pending edit is committed or rejected on
        ' focus loss; without a pending edit nothing happens.
        txtTimeNodes_KeyPress(txtTimeNodes, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub
End Class
