Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports ADSIMShared.General
Imports SELROLOR.COConst
Imports general = ADSIMShared.General
Partial Public Class CycleOrganizer
	Inherits System.Windows.Forms.UserControl

    Private Sub cboStepDepend_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStepDepend.SelectedIndexChanged
        Dim CurrentStepNo As Integer
        Dim CurrentCycleNo As Integer
        Dim iDependVal As Integer

        If bInitialise = False Then Exit Sub

        Try
            CurrentCycleNo = CurrentCycle()
            CurrentStepNo = CurrentStep()

            'Occurs when user selects depends on info (cboStepDepend)
            If IsNumeric(cboStepDepend.Text) = False Then
                ' Non-numeric text, such as a blank entry, is stored as dependent step 0.
                iDependVal = 0
            Else
                ' CInt rounds numeric text, so "2.5" becomes 2.
                iDependVal = CInt(cboStepDepend.Text)
            End If

            'Only update if the dependent step value has actually changed
            If iDependVal <> COData.Cycles(CurrentCycleNo).Steps(CurrentStepNo).StepControls.DependentStep Then
                'Put the value back in the record
                COData.Cycles(CurrentCycleNo).Steps(CurrentStepNo).StepControls.DependentStep = iDependVal

                'Set the dirty marker for the cycle
                CycleDirty((CurrentCycleNo), True)

                'Ensure that this relationship doesn't clash
                COData.CheckInteractions(CurrentCycleNo)

                'Now rebuild the interactions flex grid
                BuildInteractions(CurrentCycleNo)

                ' Times are checked only after the interactions have been checked and rebuilt for
                ' the new dependency.
                COData.CheckTimes(CurrentCycleNo, Me.ControlContext, AMCurrentVars)

                BuildManipulated(CurrentStepNo, CurrentCycleNo)

                ' Both flags stay raised only while the step control is rebuilt, and they are
                ' lowered straight afterwards.
                bStepUpdate = True
                bDependsUpdate = True
                BuildStepControl((CurrentStepNo), (CurrentCycleNo))
                bDependsUpdate = False
                bStepUpdate = False

            End If
        Catch ex As Exception
            DisplayError("cboStepDepend_Click")
        End Try
    End Sub

    Private Sub cboStepMonComp_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStepMonComp.SelectedIndexChanged

        If bInitialise = False Then Exit Sub
        If bLoadingComboBox = True Then Exit Sub

        ' Only a real change is stored and marks the cycle dirty. The comparison ignores case
        ' under Option Compare Text.
        If cboStepMonComp.Text <> COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.Comparator Then
            'Occurs when user selects comparator (cboStepMonComp)
            COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.Comparator = cboStepMonComp.Text
            'Set the dirty marker for the cycle
            CycleDirty(CurrentCycle(), False)
        End If

    End Sub

    Private Sub cboStepMonVar_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStepMonVar.SelectedIndexChanged
        Dim pos As Integer
        Dim CurrentCycleNumber As Integer
        Dim CurrentStepNumber As Integer

        If bInitialise = False Then Exit Sub

        Try
            'NB    code changed. Now dynamically computes the uom and value. This avoids synchronisation errors
            'with the master set of variables.
            With cboStepMonVar
                Dim NewVar As Object
                If Not .Tag Is Nothing Then
                    pos = InStr(1, CStr(.Tag), "|")
                    ' Tag is written by the KeyPress handler as "cycle|step". For example, "3|12"
                    ' gives pos 2, cycle 3 and step 12. This ties a typed entry to the step that
                    ' was current when typing began, even if the current step has moved on since.
                    ' The Tag is cleared after one use.
                    CurrentCycleNumber = CInt(VB.Left(CStr(.Tag), pos - 1))
                    CurrentStepNumber = CInt(Mid(CStr(.Tag), pos + 1))
                    .Tag = Nothing
                Else
                    CurrentCycleNumber = CurrentCycle()
                    CurrentStepNumber = CurrentStep()
                End If

                ' Option Compare Text makes this comparison case-insensitive, so a path that
                ' differs only in case counts as unchanged.
                If Trim(.Text) <> COData.Cycles(CurrentCycleNumber).Steps(CurrentStepNumber).StepControls.MonitoredVar.VarPath Then
                    ' A blank entry or "[Undefined]" is treated as de-selecting the monitored
                    ' variable.
                    If Trim(.Text) <> "" And Trim(.Text) <> "[Undefined]" Then
                        'Occurs when a var is selected from a combo box for a step

                        'Set the var path
                        COData.Cycles(CurrentCycleNumber).Steps(CurrentStepNumber).StepControls.MonitoredVar.VarPath = Trim(.Text)

                        'Get the var
                        NewVar = AMCurrentVars.Resolve(Trim(.Text))


                        'Set the current UOM and Value for the var
                        COData.Cycles(CurrentCycleNumber).Steps(CurrentStepNumber).StepControls.MonitoredVar.Units = NewVar.Units("CurrentUnits")
                        ' Units and Value are both read in "CurrentUnits", so the stored value
                        ' always matches the stored unit.
                        COData.Cycles(CurrentCycleNumber).Steps(CurrentStepNumber).StepControls.MonitoredVar.Value = NewVar.Value("CurrentUnits")

                        'Set the value in the text box
                        txtStepMonVarVal.Text = NewVar.Value("CurrentUnits")
                        txtStepMonVarVal.Tag = Nothing

                        'Fill the uom combo
                        bLoadingComboBox = True
                        ' Raising bLoadingComboBox while the UOM list is refilled stops the UOM
                        ' and comparator handlers from reacting. Otherwise the UOM handler would
                        ' convert the value that was just stored.
                        LoadValidUOMs(cboStepMonVarUOM, NewVar)
                        bLoadingComboBox = False

                        'Set the base UOM in the cycle data
                        COData.Cycles(CurrentCycleNumber).Steps(CurrentStepNumber).StepControls.MonitoredVar.BaseUOM = AMCurrentVars.GetBaseUOM(.Text)

                        'Set the Mult and Offset
                        COData.Cycles(CurrentCycleNumber).Steps(CurrentStepNumber).StepControls.MonitoredVar.UOMMult = AMCurrentVars.GetUOMMultiplier(cboStepMonVar.Text, cboStepMonVarUOM.Text)
                        ' The multiplier and offset here are read for whatever unit the UOM combo
                        ' shows after LoadValidUOMs has refilled it.
                        COData.Cycles(CurrentCycleNumber).Steps(CurrentStepNumber).StepControls.MonitoredVar.UOMOffset = AMCurrentVars.GetUOMOffset(cboStepMonVar.Text, cboStepMonVarUOM.Text)

                        NewVar = Nothing

                    Else
                        'Occurs when a var is de-selected from a combo box for a step

                        'Set the MV path to undefined
                        COData.Cycles(CurrentCycleNumber).Steps(CurrentStepNumber).StepControls.MonitoredVar.VarPath = "[Undefined]"

                        ' Units is reset before the UOM combo is cleared. If clearing fires the
                        ' UOM handler, it then sees "" equal to Units and does nothing.
                        COData.Cycles(CurrentCycleNumber).Steps(CurrentStepNumber).StepControls.MonitoredVar.Units = "" 'Reset UOM
                        COData.Cycles(CurrentCycleNumber).Steps(CurrentStepNumber).StepControls.MonitoredVar.Value = 0 'Reset Value

                        'Empty the Value Text box and Tag
                        txtStepMonVarVal.Text = ""
                        txtStepMonVarVal.Tag = Nothing

                        cboStepMonVarUOM.Text = "" 'Reset combo box UOM

                        cboStepMonVarUOM.Items.Clear() 'Empty it

                    End If

                    'Set the dirty marker for the cycle
                    CycleDirty(CurrentCycleNumber, True)
                End If

            End With
        Catch ex As Exception
            DisplayError("cboStepMonVar_Click")
        End Try

    End Sub

    Private Sub cboStepMonVar_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cboStepMonVar.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim i As Integer

        Try
            With cboStepMonVar

                'With a ComboBox, when you select from the list, Click events
                'fire. When you key in a value, you get a keypress event when
                'you press enter, but the click event isn't fired until you
                'select a different value from the combo.  In order to get
                'the "real time" reaction to a combo's entry, call the click
                'event from the KeyPress event if the Enter key is pressed.
                'However, if just the click event is invoked, the external
                'file is updated with the key pressed, but not entered.  Any
                'selection from the list thereafter will update the record
                'with the newly selected value, but in the meantime, anytime
                'any other record on the form is changed (e.g. clicking on
                'flow slider and producing a new source flow rate), the key
                'pressed value will be stored, but never displayed.  If the
                'ListIndex is found to be -1 when the KeyPress event is
                'processed, it means that the value entered isn't yet stored
                'in the .List property  is now part of the list.  If the key
                'hasn't changed from the original key pressed, then repopulate
                'the screen after updating the file.  In the other case, when
                'a value is selected from the list and a new key is pressed,
                'this value should be lost, since the new value was never
                'really entered nor validated.  In an effort to overlay key
                'presses on the same index, the initial keypress will always
                'invoke the dropdown list.  This code only gets executed during
                'the second for subsequent key presses.

                If KeyAscii = System.Windows.Forms.Keys.Return Then
                    If .SelectedIndex < 0 Then
                        For i = 0 To .Items.Count - 1
                            ' Setting SelectedIndex raises SelectedIndexChanged, and that handler
                            ' stores the variable. Typed text that matches no item selects
                            ' nothing, so nothing is stored.
                            If .Text = VB6.GetItemString(cboStepMonVar, i) Then
                                .SelectedIndex = i
                                Exit For
                            End If
                        Next
                    Else
                        ' An item is selected, but the text has been edited away from it, so the
                        ' list is searched again for the typed text.
                        If .Text <> VB6.GetItemString(cboStepMonVar, .SelectedIndex) Then
                            For i = 0 To .Items.Count - 1
                                If .Text = VB6.GetItemString(cboStepMonVar, i) Then
                                    .SelectedIndex = i
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    ' Zeroing KeyAscii marks Enter as handled below, so the key is not passed on
                    ' to the combo.
                    KeyAscii = 0
                End If

                If .Tag = Nothing Then
                    ' Tag is only set when it is empty, so the first key press fixes which cycle
                    ' and step the entry belongs to.
                    .Tag = CurrentCycle() & "|" & CurrentStep()
                End If
            End With
            eventArgs.KeyChar = Chr(KeyAscii)
            If KeyAscii = 0 Then eventArgs.Handled = True

        Catch ex As Exception
            DisplayError("cboStepMonVar_KeyPress")
        End Try
    End Sub

    Private Sub cboStepMonVar_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStepMonVar.Leave
        Dim i As Integer

        Try
            With cboStepMonVar

                ' With empty text nothing is matched or selected on leaving, so clearing the box
                ' does not by itself reach the de-selection branch.
                If .Text = "" Then
                    Exit Sub 'in case the focus is lost intentionally in vessel forms
                End If

                ' This applies the same matching as the Enter key, so leaving the combo commits
                ' typed text that matches a list item.
                If .SelectedIndex < 0 Then
                    For i = 0 To .Items.Count - 1
                        If .Text = VB6.GetItemString(cboStepMonVar, i) Then
                            .SelectedIndex = i
                            Exit For
                        End If
                    Next
                Else
                    If .Text <> VB6.GetItemString(cboStepMonVar, .SelectedIndex) Then
                        For i = 0 To .Items.Count - 1
                            If .Text = VB6.GetItemString(cboStepMonVar, i) Then
                                .SelectedIndex = i
                                Exit For
                            End If
                        Next
                    End If
                End If

            End With

        Catch ex As Exception
            DisplayError("cboStepMonVar_LostFocus")
        End Try

    End Sub


    Private Sub cboStepMonVarUOM_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStepMonVarUOM.SelectedIndexChanged
        Dim Result As Object
        Dim strUnit As String

        If bInitialise = False Then Exit Sub
        If bLoadingComboBox = True Then Exit Sub

        Try
            With cboStepMonVarUOM
                If .Text <> COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.Units Then
                    'Occurs when user selects MV UOM
                    If bIsCSS = False Then
                        Result = AMCurrentVars.Resolve(COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.VarPath)

                        ' The stored value is taken from its old Units to the base unit and then
                        ' into the newly picked unit. Units is only overwritten further down,
                        ' after this conversion, because ConvertToBaseUOM has to be given the old
                        ' unit.
                        COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.Value = Result.ConvertFromBaseUOM(Result.ConvertToBaseUOM(COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.Value, COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.Units), .Text)

                        COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.BaseUOM = AMCurrentVars.GetBaseUOM(COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.VarPath)
                        COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.UOMMult = AMCurrentVars.GetUOMMultiplier(COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.VarPath, .Text)
                        COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.UOMOffset = AMCurrentVars.GetUOMOffset(COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.VarPath, .Text)

                    Else

                        ' This property is late-bound through oFlow.
                        If oFlow.Global.CSSModelSwitchOn.Value Then
                            ' In CSS mode the var path is used as a key into cCSSSpecVars. Any "*"
                            ' in the mapped path is replaced by the current step number when the
                            ' model switch is on, and by "1" otherwise. A path missing from the
                            ' dictionary throws here, before any step data is changed.
                            strUnit = Replace(cCSSSpecVars(COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.VarPath), "*", CurrentStep())
                        Else
                            strUnit = Replace(cCSSSpecVars(COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.VarPath), "*", "1")
                        End If

                        Result = oFlow.Resolve(strUnit)

                        COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.Value = Result.ConvertFromBaseUOM(Result.ConvertToBaseUOM(COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.Value, COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.Units), .Text)

                        ' In CSS mode the base unit, multiplier and offset come from the mapped
                        ' path through ControlContext, rather than from AMCurrentVars.
                        COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.BaseUOM = GetBaseUOM(ControlContext, strUnit)
                        COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.UOMMult = GetUOMMultiplier(ControlContext, strUnit, .Text)
                        COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.UOMOffset = GetUOMOffset(ControlContext, strUnit, .Text)
                    End If

                    ' This must come after the conversion above, which still reads the previous
                    ' Units.
                    COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.Units = .Text
                    ' The text box is refreshed so that it shows the value converted into the new
                    ' unit.
                    txtStepMonVarVal.Text = CStr(COData.Cycles(CurrentCycle()).Steps(CurrentStep()).StepControls.MonitoredVar.Value)

                    'Set the dirty marker for the cycle
                    CycleDirty(CurrentCycle(), False)

                    Result = Nothing
                End If
            End With

        Catch ex As Exception
            DisplayError("cboStepMonVarUOM_Click")
        End Try
    End Sub

End Class
