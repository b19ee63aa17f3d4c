' Commits edits made in the step fields of the cycle organizer back to COData and marks the owning
' cycle changed through CycleDirty. Each text box works in two phases. TextChanged stamps its Tag
' with "cycle|step" for the cycle and step shown at that moment. KeyPress reads the Tag back:
' Escape restores the stored value, and Enter validates and stores the text before clearing the
' Tag; a box whose Tag is Nothing has no pending edit and its keys pass through. Leave replays
' Enter, and the compared-variable combo box instead commits from SelectedIndexChanged, with its
' KeyPress and Leave only matching typed text to a list item.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ADSIMShared.General

Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Enter accepts only a number inside the Lower and Upper bounds of the variable resolved from
    ''' VarPath, both read in the variable's own Units. A value outside them can still be stored if
    ''' the user agrees to have the bounds changed through ModifyBounds.
    ''' </summary>
    Private Sub txtStepMonVarVal_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStepMonVarVal.KeyPress
        ' Converting the Char to a character code lets the cases below compare it with Keys.Escape
        ' (27) and Keys.Enter (13), which match the Esc and carriage-return character codes.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Try
            With txtStepMonVarVal
                If Not .Tag Is Nothing Then
                    ' The Tag holds "cycle|step" from TextChanged. For a Tag of "3|12", InStr
                    ' gives 2, so the cycle is Left(Tag, 1) = 3 and the step is Mid(Tag, 3) = 12.
                    ' Using the stamped indices rather than the current selection keeps the edit
                    ' on the step where typing began.
                    Dim lPointer As Integer = InStr(1, .Tag, "|", CompareMethod.Text)
                    Dim lCycle As Integer = CInt(Strings.Left(.Tag, lPointer - 1))
                    Dim lStep As Integer = CInt(Mid(.Tag, lPointer + 1))
                    Select Case KeyAscii
                        Case System.Windows.Forms.Keys.Escape
                            ' Escape discards the pending edit and shows the stored value again.
                            .Text = CStr(COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Value)
                            ' The Tag is cleared only after Text is set, because setting Text
                            ' raises TextChanged, which stamps the Tag again; in this order a
                            ' following Leave finds no pending edit and does nothing.
                            .Tag = Nothing
                            ' A code of 0 becomes Handled = True at the end, so the Escape or
                            ' Enter key is not passed on to the text box.
                            KeyAscii = 0
                        Case System.Windows.Forms.Keys.Enter
                            If IsNumeric(.Text) Then
                                Dim RootVal As Object = AMCurrentVars.Resolve(COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.VarPath)
                                ' The range check is inclusive: with bounds 0 and 100 in the same
                                ' units, 100 is stored and 100.5 leads to the question below.
                                If CDbl(.Text) >= RootVal.Lower(COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Units) And CDbl(.Text) <= RootVal.Upper(COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Units) Then
                                    ' Storing and marking the cycle dirty happen only when the
                                    ' number differs, so Enter or Leave without a change does not
                                    ' flag the cycle. False is passed here, while the expression,
                                    ' script name and compared-variable handlers pass True.
                                    If COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Value <> CDbl(.Text) Then
                                        COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Value = CDbl(.Text)
                                        CycleDirty(lCycle, False)
                                        .SelectAll()
                                    End If
                                Else
                                    ' DefaultButton2 makes No the default answer, which shows the
                                    ' stored value again. Any other answer passes the entered
                                    ' value and its units to ModifyBounds for this VarPath and
                                    ' then stores the value.
                                    Select Case (MsgBox("The value entered is beyond" & vbNewLine & _
                                                        " the bounds of " & SigFigFormat(lSigFig, RootVal.Lower(COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Units)) & _
                                                        COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Units & vbNewLine & _
                                                        " to " & SigFigFormat(lSigFig, RootVal.Upper(COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Units)) & _
                                                        COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Units & _
                                                        " !" & vbNewLine & vbNewLine & _
                                                        "Do you wish to modify the" & vbNewLine & _
                                                        "bounds all all variables that" & vbNewLine & _
                                                        "are of type " & RootVal.TypeName & "?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Variable bounds"))
                                        Case MsgBoxResult.No
                                            .Text = CStr(COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Value)
                                        Case Else
                                            ModifyBounds(COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.VarPath, CDbl(.Text), COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Units)
                                            COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Value = CDbl(.Text)
                                            CycleDirty(lCycle, False)
                                            .SelectAll()
                                    End Select
                                End If
                                RootVal = Nothing
                            Else
                                ' Non-numeric text is refused, and the stored value is shown again
                                ' through SigFigFormat with lSigFig.
                                MsgBox("The value you have entered" & vbNewLine & "is not numeric.", MsgBoxStyle.Exclamation, "Monitored Value")
                                .Text = SigFigFormat(lSigFig, COData.Cycles(lCycle).Steps(lStep).StepControls.MonitoredVar.Value)
                            End If
                            ' The Tag is cleared on every Enter path, accepted or refused, after
                            ' any Text reset above. The edit then counts as finished until the
                            ' next typed change stamps the box again.
                            .Tag = Nothing
                            KeyAscii = 0
                    End Select
                End If
            End With
            ' Writing back Chr(0) and setting Handled keeps a consumed key out of the control; any
            ' other key is written back unchanged and typed normally.
            eventArgs.KeyChar = Chr(KeyAscii)
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch excep As System.Exception
            ' Any exception, for example from parsing the Tag or from the model lookups, is
            ' reported through DisplayError with the handler name instead of reaching the form.
            DisplayError("txtStepMonVarVal_KeyPress")
        End Try
    End Sub
    Private Sub txtStepMonVarVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStepMonVarVal.Leave
        ' Leaving the box replays Enter (ControlChars.Cr is code 13), so focus loss commits or
        ' refuses the pending text exactly as Enter does; with no Tag it does nothing.
        txtStepMonVarVal_KeyPress(txtStepMonVarVal, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Sub txtStepName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStepName.TextChanged
        ' Changes made while bInitialise is False do not stamp the Tag, so Enter and Leave never
        ' commit them.
        If Not bInitialise Then
            Exit Sub
        End If
        txtStepName.Tag = CurrentCycle() & "|" & CurrentStep()
    End Sub

    Private Sub txtStepName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStepName.KeyPress
        ' This handler has no Try block, so an exception from parsing the Tag or reading the model
        ' reaches its caller, including the Leave handler below.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        With txtStepName
            If Not .Tag Is Nothing Then
                Dim lPointer As Integer = InStr(1, .Tag, "|", CompareMethod.Text)
                Dim lCycle As Integer = CInt(Strings.Left(.Tag, lPointer - 1))
                Dim lStep As Integer = CInt(Mid(.Tag, lPointer + 1))
                Select Case KeyAscii
                    Case System.Windows.Forms.Keys.Escape
                        ' Escape shows the stored description again; the Tag is cleared after Text
                        ' is set, for the same reason as in the monitored value box.
                        .Text = COData.Cycles(lCycle).Steps(lStep).Description
                        .Tag = Nothing
                        KeyAscii = 0
                    Case System.Windows.Forms.Keys.Enter
                        ' The text is trimmed before it is compared and stored. Option Compare
                        ' Text makes this comparison ignore case, so changing "Purge" to "purge"
                        ' compares equal and is not stored.
                        If COData.Cycles(lCycle).Steps(lStep).Description <> Trim(.Text) Then
                            COData.Cycles(lCycle).Steps(lStep).Description = Trim(.Text)
                            ' Tabs are indexed from 0 and steps from 1, so tab lIndex - 1 gets the
                            ' description of step lIndex. With three tabs, tabs 0, 1 and 2 show
                            ' steps 1, 2 and 3 of the stamped cycle. Every tab's tooltip is
                            ' rewritten, not only the edited one.
                            For lIndex As Integer = 1 To tbsSteps.TabPages.Count
                                tbsSteps.TabPages.Item(lIndex - 1).ToolTipText = COData.Cycles(lCycle).Steps(lIndex).Description
                            Next lIndex
                            CycleDirty(lCycle, False)
                            .SelectAll()
                        End If
                        .Tag = Nothing
                        KeyAscii = 0
                End Select
            End If
        End With

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    Private Sub txtStepName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStepName.Leave
        ' Focus loss commits the step name the same way as Enter.
        txtStepName_KeyPress(txtStepName, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Sub txtStepMonVarVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStepMonVarVal.TextChanged
        If Not bInitialise Then
            Exit Sub
        End If
        ' As with the step name, only changes made while bInitialise is True become pending edits.
        txtStepMonVarVal.Tag = CurrentCycle() & "|" & CurrentStep()
    End Sub

    Private Sub txtStepExp_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStepExp.TextChanged
        If Not bInitialise Then
            Exit Sub
        End If
        ' Only changes made while bInitialise is True become pending edits for the expression.
        txtStepExp.Tag = CurrentCycle() & "|" & CurrentStep()
    End Sub

    Private Sub txtStepExp_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStepExp.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        With txtStepExp
            If Not .Tag Is Nothing Then
                Dim lPointer As Integer = InStr(1, .Tag, "|", CompareMethod.Text)
                Dim lCycle As Integer = CInt(Strings.Left(.Tag, lPointer - 1))
                Dim lStep As Integer = CInt(Mid(.Tag, lPointer + 1))
                Select Case KeyAscii
                    Case System.Windows.Forms.Keys.Escape
                        ' Escape restores the stored expression; Text is set before the Tag is
                        ' cleared so that TextChanged cannot leave it stamped.
                        .Text = COData.Cycles(lCycle).Steps(lStep).StepControls.Expression
                        .Tag = Nothing
                        KeyAscii = 0
                    Case System.Windows.Forms.Keys.Enter
                        ' The expression ends the step, so a change is a change of structure.
                        If COData.Cycles(lCycle).Steps(lStep).StepControls.Expression <> Trim(.Text) Then
                            ' The trimmed text is stored as it is, and the expression itself is
                            ' not checked here.
                            COData.Cycles(lCycle).Steps(lStep).StepControls.Expression = Trim(.Text)
                            CycleDirty(lCycle, True)
                            .SelectAll()
                        End If
                        .Tag = Nothing
                        KeyAscii = 0
                End Select
            End If
        End With

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    Private Sub txtStepExp_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStepExp.Leave
        ' Focus loss commits the expression the same way as Enter.
        txtStepExp_KeyPress(txtStepExp, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Sub txtStepOpt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStepOpt.TextChanged
        If Not bInitialise Then
            Exit Sub
        End If
        ' Only changes made while bInitialise is True become pending script-name edits.
        txtStepOpt.Tag = CurrentCycle() & "|" & CurrentStep()
    End Sub

    Private Sub txtStepOpt_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStepOpt.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Try
            With txtStepOpt
                If Not .Tag Is Nothing Then
                    Dim lPointer As Integer = InStr(1, .Tag, "|", CompareMethod.Text)
                    Dim lCycle As Integer = CInt(Strings.Left(.Tag, lPointer - 1))
                    Dim lStep As Integer = CInt(Mid(.Tag, lPointer + 1))
                    Select Case KeyAscii
                        Case System.Windows.Forms.Keys.Escape
                            .Text = COData.Cycles(lCycle).Steps(lStep).Others.ScriptName
                            .Tag = Nothing
                            KeyAscii = 0
                        Case System.Windows.Forms.Keys.Enter
                            ' The raw text is compared and stored without trimming, unlike the
                            ' name and expression boxes, so leading or trailing spaces give a
                            ' different name.
                            If .Text <> COData.Cycles(lCycle).Steps(lStep).Others.ScriptName Then
                                Dim oErrCheck As CheckNameErrors
                                ' CheckName returns a CheckNameErrors value in which 0 means no
                                ' error; any other value refuses the name and shows the stored one
                                ' again.
                                oErrCheck = CheckName(.Text)
                                If oErrCheck <> 0 Then
                                    MsgBox("Invalid script name given" & vbNewLine & vbNewLine & "Original name restored.", MsgBoxStyle.Exclamation, "Step Script Name")
                                    .Text = COData.Cycles(lCycle).Steps(lStep).Others.ScriptName
                                Else
                                    ' ScriptAvail ends up empty when the lookup fails, which is
                                    ' read as the name not yet existing. Otherwise the user is
                                    ' asked whether to reuse the existing script.
                                    Dim ScriptAvail As String = "OK"
                                    Try
                                        ' The returned script text is not used, because only
                                        ' whether the call throws matters here.
                                        oFlow.GetScriptText(.Text)
                                    Catch
                                        ScriptAvail = ""
                                    End Try
                                    If ScriptAvail = "" Then
                                        COData.Cycles(lCycle).Steps(lStep).Others.ScriptName = .Text
                                        ' A new script name passes True to CycleDirty, as the
                                        ' expression does.
                                        CycleDirty(lCycle, True)
                                        .SelectAll()
                                    Else
                                        ' An existing script is taken only on Yes; any other
                                        ' answer shows the stored name again, and in every case
                                        ' the Tag is cleared below.
                                        Select Case (MsgBox("The script " & .Text & " is" & vbNewLine & _
                                                            "already present in the flowsheet." & vbNewLine & vbNewLine & _
                                                            "Do you wish to reuse this script?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Step Script Name"))
                                            Case MsgBoxResult.Yes
                                                COData.Cycles(lCycle).Steps(lStep).Others.ScriptName = .Text
                                                CycleDirty(lCycle, True)
                                                .SelectAll()
                                            Case Else
                                                .Text = COData.Cycles(lCycle).Steps(lStep).Others.ScriptName
                                        End Select
                                    End If
                                End If
                            End If
                            .Tag = Nothing
                            KeyAscii = 0
                    End Select
                End If

            End With
            eventArgs.KeyChar = Chr(KeyAscii)
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch excep As System.Exception
            DisplayError("txtStepOpt_KeyPress")
        End Try
    End Sub
    Private Sub txtStepOpt_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStepOpt.Leave
        txtStepOpt_KeyPress(txtStepOpt, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Sub txtStepTime_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStepTime.TextChanged
        ' Unlike the other boxes, this one stamps its Tag even while bInitialise is False. Text
        ' set by code therefore also becomes pending and is processed on the next Enter or Leave.
        txtStepTime.Tag = CurrentCycle() & "|" & CurrentStep()
    End Sub

    Private Sub txtStepTime_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtStepTime.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Try
            With txtStepTime
                If Not .Tag Is Nothing Then
                    Dim lPointer As Integer = InStr(1, .Tag, "|", CompareMethod.Text)
                    Dim lCycle As Integer = CInt(Strings.Left(.Tag, lPointer - 1))
                    Dim lStep As Integer = CInt(Mid(.Tag, lPointer + 1))
                    Select Case KeyAscii
                        Case System.Windows.Forms.Keys.Escape
                            .Text = CStr(COData.Cycles(lCycle).Steps(lStep).StepControls.StepTime.Value)
                            .Tag = Nothing
                            KeyAscii = 0
                        Case System.Windows.Forms.Keys.Enter
                            ' Any number of 0 or more is accepted. Negative and non-numeric text
                            ' are refused with a message, and the stored time is shown again
                            ' through SigFigFormat.
                            If IsNumeric(.Text) Then
                                If CDbl(.Text) >= 0 Then
                                    If COData.Cycles(lCycle).Steps(lStep).StepControls.StepTime.Value = CDbl(.Text) Then KeyAscii = 0

                                    COData.Cycles(lCycle).Steps(lStep).StepControls.StepTime.Value = CDbl(.Text)

                                    Dim blnDidChangeRampTimes As Boolean = False
                                    ' No ramp may run longer than its step. Any manipulated
                                    ' variable whose ramp time exceeds the new step time is cut to
                                    ' the step time, and the change is logged through oApp.Msg.
                                    ' With a step time of 5, a ramp of 8 becomes 5 and a ramp of 3
                                    ' is left alone; times are shown in the unit chosen in
                                    ' cboStepTimeUOM.
                                    For Each xManipVar As ManipVar In COData.Cycles(lCycle).Steps(lStep).Manipulated
                                        If xManipVar.RampControls.RampTime.Value > COData.Cycles(lCycle).Steps(lStep).StepControls.StepTime.Value Then
                                            blnDidChangeRampTimes = True
                                            oApp.Msg(" ")
                                            oApp.Msg("Ramped variable " & xManipVar.VarPath & " will have its")
                                            oApp.Msg("current ramp time of " & CStr(xManipVar.RampControls.RampTime.Value) & cboStepTimeUOM.Text & " changed to " & CStr(COData.Cycles(lCycle).Steps(lStep).StepControls.StepTime.Value) & cboStepTimeUOM.Text)
                                            xManipVar.RampControls.RampTime.Value = COData.Cycles(lCycle).Steps(lStep).StepControls.StepTime.Value
                                        End If
                                    Next xManipVar

                                    If blnDidChangeRampTimes Then
                                        ' BuildManipulated runs for the edited step and cycle only
                                        ' when at least one of that step's ramps was cut.
                                        BuildManipulated(lStep, lCycle)
                                    End If

                                    ' Every step whose RootStepDependency in this cycle is the
                                    ' edited step takes the same time and has its ramps cut the
                                    ' same way. The loop starts at step 2, so step 1 is never
                                    ' treated as dependent. If steps 3 and 4 both have root 2,
                                    ' setting step 2 to 10 sets both to 10.
                                    For lDepStep As Integer = 2 To COData.Cycles(lCycle).Steps.Count
                                        If COData.RootStepDependency(lCycle, lDepStep) = lStep Then
                                            COData.Cycles(lCycle).Steps(lDepStep).StepControls.StepTime.Value = CDbl(.Text)

                                            For Each xManipVar As ManipVar In COData.Cycles(lCycle).Steps(lDepStep).Manipulated
                                                If xManipVar.RampControls.RampTime.Value > COData.Cycles(lCycle).Steps(lDepStep).StepControls.StepTime.Value Then
                                                    blnDidChangeRampTimes = True
                                                    oApp.Msg(" ")
                                                    oApp.Msg("Ramped variable " & xManipVar.VarPath & " in dependent step " & lDepStep & " will")
                                                    oApp.Msg("have its current ramp time of " & CStr(xManipVar.RampControls.RampTime.Value) & cboStepTimeUOM.Text & " changed to " & CStr(COData.Cycles(lCycle).Steps(lDepStep).StepControls.StepTime.Value) & cboStepTimeUOM.Text)
                                                    xManipVar.RampControls.RampTime.Value = COData.Cycles(lCycle).Steps(lDepStep).StepControls.StepTime.Value
                                                End If
                                            Next xManipVar
                                        End If
                                    Next lDepStep
                                    ' A time change passes False to CycleDirty, like the monitored
                                    ' value.
                                    CycleDirty(lCycle, False)
                                    .SelectAll()
                                Else
                                    MsgBox("The time value must be >= 0 " & cboStepTimeUOM.Text, MsgBoxStyle.Exclamation, "Step Time")
                                    .Text = SigFigFormat(lSigFig, COData.Cycles(lCycle).Steps(lStep).StepControls.StepTime.Value)
                                End If
                            Else
                                MsgBox("The value you have entered" & vbNewLine & "is not numeric.", MsgBoxStyle.Exclamation, "Step Time")
                                .Text = SigFigFormat(lSigFig, COData.Cycles(lCycle).Steps(lStep).StepControls.StepTime.Value)
                            End If
                            .Tag = Nothing
                            KeyAscii = 0
                    End Select
                End If
            End With
            eventArgs.KeyChar = Chr(KeyAscii)
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch excep As System.Exception
            DisplayError("txtStepTime_KeyPress")
        End Try
    End Sub
    Private Sub txtStepTime_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStepTime.Leave
        ' Focus loss commits the step time the same way as Enter.
        txtStepTime_KeyPress(txtStepTime, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Sub cboStepCompVar_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStepCompVar.SelectedIndexChanged
        ' Selections made while bInitialise is False are not stored.
        If Not bInitialise Then Exit Sub

        Try
            With cboStepCompVar
                Dim lCycle As Integer
                Dim lStep As Integer

                ' A Tag set by KeyPress carries the step where typing began and is cleared as soon
                ' as it is read. Without a Tag, the current cycle and step are used, as for a
                ' click in the list.
                If Not .Tag Is Nothing Then
                    Dim lPointer As Integer = InStr(1, .Tag, "|", CompareMethod.Text)
                    lCycle = CInt(Strings.Left(.Tag, lPointer - 1))
                    lStep = CInt(Mid(CStr(.Tag), lPointer + 1))
                    .Tag = Nothing
                Else
                    lCycle = CurrentCycle()
                    lStep = CurrentStep()
                End If

                ' This comparison ignores case, so picking an item that differs from the stored
                ' name only in case is not stored.
                If Trim(.Text) <> COData.Cycles(lCycle).Steps(lStep).StepControls.ComparedVar Then
                    ' Empty text and the literal "[Undefined]" are both stored as "[Undefined]".
                    If Trim(.Text) <> "" And Trim(.Text) <> "[Undefined]" Then
                        COData.Cycles(lCycle).Steps(lStep).StepControls.ComparedVar = Trim(.Text)
                    Else
                        COData.Cycles(lCycle).Steps(lStep).StepControls.ComparedVar = "[Undefined]"
                    End If
                    ' A new compared variable passes True to CycleDirty, as the expression does.
                    CycleDirty(lCycle, True)
                End If
            End With
        Catch excep As System.Exception
            DisplayError("cboStepCompVar_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Typing only matches text to a list item; storing happens in SelectedIndexChanged, which
    ''' fires when a match is selected here.
    ''' </summary>
    Private Sub cboStepCompVar_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cboStepCompVar.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim lIndex As Integer

        Try
            With cboStepCompVar
                If KeyAscii = System.Windows.Forms.Keys.Enter Then
                    ' When nothing is selected, or the text no longer equals the selected item,
                    ' the list is searched for the first item whose text equals the typed text,
                    ' ignoring case, and that item is selected. Typed text that matches no item
                    ' selects nothing and so is not stored.
                    If .SelectedIndex < 0 Then
                        For lIndex = 0 To .Items.Count - 1
                            If .Text = Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cboStepCompVar, lIndex) Then
                                .SelectedIndex = lIndex
                                Exit For
                            End If
                        Next lIndex
                    ElseIf .Text <> Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cboStepCompVar, .SelectedIndex) Then
                        For lIndex = 0 To .Items.Count - 1
                            If .Text = Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cboStepCompVar, lIndex) Then
                                .SelectedIndex = lIndex
                                Exit For
                            End If
                        Next lIndex
                    End If
                    ' Enter is consumed whether or not a match was found.
                    KeyAscii = 0
                End If
                ' The first key typed stamps the step being edited, and an existing Tag is kept,
                ' so a later selection change applies to that step. With Option Strict Off, a Tag
                ' of Nothing compares equal to Nothing and a "cycle|step" string compares unequal.
                If .Tag = Nothing Then
                    .Tag = CurrentCycle() & "|" & CurrentStep()
                End If
            End With
            eventArgs.KeyChar = Chr(KeyAscii)
            If KeyAscii = 0 Then
                eventArgs.Handled = True
            End If
        Catch excep As System.Exception
            DisplayError("cboStepCompVar_KeyPress")
        End Try
    End Sub
    ''' <summary>
    ''' Focus loss runs the same matching as Enter, so text typed without pressing Enter is still
    ''' matched to an item; no key is consumed and no Tag is stamped here.
    ''' </summary>
    Private Sub cboStepCompVar_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStepCompVar.Leave
        Dim lIndex As Integer

        Try
            With cboStepCompVar
                If .SelectedIndex < 0 Then
                    For lIndex = 0 To .Items.Count - 1
                        If .Text = Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cboStepCompVar, lIndex) Then
                            .SelectedIndex = lIndex
                            Exit For
                        End If
                    Next lIndex
                ElseIf .Text <> Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cboStepCompVar, .SelectedIndex) Then
                    For lIndex = 0 To .Items.Count - 1
                        If .Text = Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cboStepCompVar, lIndex) Then
                            .SelectedIndex = lIndex
                            Exit For
                        End If
                    Next lIndex
                End If
            End With
        Catch excep As System.Exception
            DisplayError("cboStepCompVar_LostFocus")
        End Try

    End Sub

End Class
