' Handles the events of the cycle organizer's manipulated-variables grid and its interaction grid.
' A manipulated cell edit is checked against the variable's bounds or the step timing before it is
' written into COData, and the cycle is then marked dirty. A rejected edit puts the cell's
' original value back while bGridInitialise is raised, so the restore is not validated again. The
' mouse, key and visibility handlers drive the shared context menu and edit mode. When an
' interaction partner is picked, the partner links are rewired and the grids and times are rebuilt
' in a fixed order. Option Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text

Imports ADSIMShared.General
Imports Infragistics.Win.UltraWinGrid
Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

#Region "Manipulated Vars Grid"
    ''' <summary>
    ''' Each step column's Tag holds "cycle|step", and the grid row index selects the item in that
    ''' step's Manipulated collection. Column 1 edits the variable's Value, column 5 its ramp
    ''' TargetValue and column 6 its ramp time. Other columns pass through the Select Case
    ''' untouched.
    ''' </summary>
    Private Sub grdManip_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdManip.AfterCellUpdate

        ' bGridInitialise is True while this code writes cell values itself, for example when it
        ' restores OriginalValue. Returning here stops those writes from being validated as user
        ' edits.
        If bGridInitialise Then Return

        Dim cellChange As Infragistics.Win.UltraWinGrid.UltraGridCell
        Dim colKeyChange As Infragistics.Win.UltraWinGrid.UltraGridColumn

        Dim vObject As Object
        Dim iStep As Integer, iCycle As Integer, lTagSplit As Integer
        Dim iRow As Integer, iCol As Integer
        Dim sVarPath As String = String.Empty
        Dim sNewCellValue As String = String.Empty
        Dim sOriginalCellValue As String = String.Empty
        Dim oVariable As ManipVar

        Try

            cellChange = e.Cell
            colKeyChange = cellChange.Column
            sNewCellValue = cellChange.Text
            sOriginalCellValue = cellChange.Value.ToString

            iRow = cellChange.Row.Index
            iCol = cellChange.Column.Index

            ' Columns with an empty Tag are not step columns, so there is no cycle or step to
            ' validate against.
            If cellChange.Column.Tag = "" Then
                Exit Sub
            End If

            'don't try and validate rows with no variable path
            lTagSplit = InStr(1, colKeyChange.Tag, "|")
            ' The Tag is split at its first "|", and both parts convert implicitly to Integer. For
            ' example, Tag "2|5" gives lTagSplit 2, iCycle 2 and iStep 5. A tag with no "|" makes
            ' Left raise an error, which ends in the Catch.
            iCycle = Strings.Left(colKeyChange.Tag, lTagSplit - 1)  'string
            iStep = Mid(colKeyChange.Tag, lTagSplit + 1)  'string

            ' The grid row index is used directly as the key into the step's Manipulated
            ' collection, so the row order must match the collection order.
            oVariable = COData.Cycles.Item(iCycle).Steps.Item(iStep).Manipulated.Item(iRow)
            sVarPath = oVariable.VarPath

            Select Case iCol
                Case 1, 5

                    ' The bounds object is chosen by mode. Outside CSS, the path is resolved in
                    ' AMCurrentVars. In CSS, the path's spec pattern has "*" replaced by the step
                    ' number when the model switch is on, and by "1" otherwise. For example, a
                    ' pattern "A(*)" in step 3 becomes "A(3)" or "A(1)".
                    If Not bIsCSS Then
                        vObject = AMCurrentVars.Resolve(sVarPath)
                    ElseIf oFlow.Global.CSSModelSwitchOn.Value Then 'get the css array index variable
                        vObject = oFlow.Resolve(Replace(cCSSSpecVars.Item(sVarPath), "*", iStep)) 'get the css array index variable
                    Else
                        vObject = oFlow.Resolve(Replace(cCSSSpecVars.Item(sVarPath), "*", "1"))
                    End If

                    If IsNumeric(sNewCellValue) Then
                        ' Both bounds are inclusive and are taken in the variable's own units.
                        ' With bounds 0 to 100, an entry of 100 is stored, but 100.5 goes to the
                        ' out-of-range prompt.
                        If CDbl(sNewCellValue) >= vObject.Lower(oVariable.Units) And CDbl(sNewCellValue) <= vObject.Upper(oVariable.Units) Then
                            'new valid data entered
                            If (oVariable.Value <> CDbl(sNewCellValue) And iCol = 1) Or (oVariable.RampControls.TargetValue <> CDbl(sNewCellValue) And iCol = 5) Then
                                ' The value is stored only if it differs from the one held for
                                ' this column. Re-entering the same number leaves the cycle clean.
                                If iCol = 1 Then
                                    oVariable.Value = CDbl(sNewCellValue)
                                Else
                                    oVariable.RampControls.TargetValue = CDbl(sNewCellValue)
                                End If

                                CycleDirty(iCycle, False)
                            End If
                        Else
                            'scaled value out of range
                            If MsgBox("The value you have entered" & vbNewLine & "for " & sVarPath & " in" & vbNewLine & "step " & iStep & " is out of the" & vbNewLine & "bounds " & SigFigFormat(lSigFig, vObject.Lower(oVariable.Units)) & " to " & SigFigFormat(lSigFig, vObject.Upper(oVariable.Units)) & " " & oVariable.Units & " !" & vbNewLine & vbNewLine & "Do you wish to modify the" & vbNewLine & "bounds for all variables of" & vbNewLine & "type " & vObject.TypeName & " ?", vbYesNo + vbCritical + vbQuestion, "Edit Manipulated Variable") = MsgBoxResult.Yes Then
                                'change the bounds for all variables of this type
                                ModifyBounds(oVariable.VarPath, CDbl(sNewCellValue), oVariable.Units)

                                ' Choosing Yes widens the bounds through ModifyBounds for every
                                ' variable of this type. The value is then stored exactly as an
                                ' in-range entry would be.
                                If iCol = 1 Then
                                    oVariable.Value = CDbl(sNewCellValue)
                                Else
                                    oVariable.RampControls.TargetValue = CDbl(sNewCellValue)
                                End If

                                CycleDirty(iCycle, False)
                            Else
                                ' Choosing No puts back the cell's original value, with the guard
                                ' raised so this handler does not process the restore.
                                bGridInitialise = True
                                cellChange.Value = cellChange.OriginalValue
                                bGridInitialise = False
                            End If
                        End If

                    Else
                        'we've tried to enter a non-numeric value
                        MsgBox("The value you have entered" & vbNewLine & "for " & sVarPath & " in" & vbNewLine & "in step " & iStep & " is not numeric." & vbNewLine & vbNewLine & "Entry ignored!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Edit Manipulated Variable")

                        'un-paint the cell
                        bGridInitialise = True
                        cellChange.Value = cellChange.OriginalValue
                        bGridInitialise = False
                    End If

                    vObject = Nothing

                ' A ramp time must always be greater than 0. When the step that governs it is time
                ' controlled, the ramp time must also be no more than that step's StepTime. The
                ' governing step is this step when RefStep is 0 and the step is not condition
                ' controlled. It is the step from RootStepDependency when RefStep is 0 and the
                ' step is condition controlled. Otherwise it is the step numbered RefStep. For
                ' example, with a governing step time of 60, entries of 30 and 60 pass, while 61
                ' and 0 are rejected.
                Case 6
                    'we are checking
                    'a. if we are editing the step that has the dependent/interacting variable then ramptime should be equal or <= this value
                    'b. if we aren't the ramptime should be <= the ramptime of the dependent/interacting variable
                    If IsNumeric(sNewCellValue) Then
                        'ramptime is a numeric value...
                        If COData.Cycles(iCycle).Steps(iStep).RefStep = 0 And (((COData.Cycles(iCycle).Steps(iStep).StepControls.Controlled <> Controlled.TimeControl And COData.Cycles(iCycle).Steps(iStep).StepControls.Controlled <> Controlled.CondControl) And CDbl(sNewCellValue) > 0) _
                        Or (COData.Cycles(iCycle).Steps(iStep).StepControls.Controlled = Controlled.TimeControl And CDbl(sNewCellValue) <= COData.Cycles(iCycle).Steps(iStep).StepControls.StepTime.Value And CDbl(sNewCellValue) > 0)) Then
                            'we are giving a valid ramptime value 1
                            If oVariable.RampControls.RampTime.Value <> CDbl(sNewCellValue) Then
                                ' The ramp time is written, and the cycle dirtied, only on a real
                                ' change.
                                oVariable.RampControls.RampTime.Value = CDbl(sNewCellValue)
                                CycleDirty(iCycle, False)
                            End If
                        ElseIf COData.Cycles(iCycle).Steps(iStep).RefStep = 0 And COData.Cycles(iCycle).Steps(iStep).StepControls.Controlled = Controlled.CondControl Then
                            ' A condition-controlled step takes its timing limit from the root of
                            ' its step dependency rather than from itself. The limit is tested by
                            ' the same greater-than-0 and no-more-than-StepTime rules.
                            If (COData.Cycles(iCycle).Steps(COData.RootStepDependency(iCycle, iStep)).StepControls.Controlled <> Controlled.TimeControl And CDbl(sNewCellValue) > 0) _
                            Or (COData.Cycles(iCycle).Steps(COData.RootStepDependency(iCycle, iStep)).StepControls.Controlled = Controlled.TimeControl And CDbl(sNewCellValue) <= COData.Cycles(iCycle).Steps(COData.RootStepDependency(iCycle, iStep)).StepControls.StepTime.Value And CDbl(sNewCellValue) > 0) Then
                                'we are giving a valid ramptime value 5 - variable dependency
                                If oVariable.RampControls.RampTime.Value <> CDbl(sNewCellValue) Then
                                    oVariable.RampControls.RampTime.Value = CDbl(sNewCellValue)
                                    CycleDirty(iCycle, False)
                                End If
                            Else
                                ' The message depends on whether the governing step is time
                                ' controlled. If it is not, the only way to fail is an entry of 0
                                ' or less, so the shorter message is shown.
                                If COData.Cycles(iCycle).Steps(COData.RootStepDependency(iCycle, iStep)).StepControls.Controlled = Controlled.TimeControl Then
                                    MsgBox("The value you have entered" & vbNewLine & "for " & sVarPath & "'s ramp time" & vbNewLine & "in step " & iStep & " does not correspond" & vbNewLine & "with the dependent step time" & vbNewLine & "(step " & COData.RootStepDependency(iCycle, iStep) & ", length " & SigFigFormat(lSigFig, COData.Cycles(iCycle).Steps(COData.RootStepDependency(iCycle, iStep)).StepControls.StepTime.Value) & " " & COData.Cycles(iCycle).Steps(COData.RootStepDependency(iCycle, iStep)).StepControls.StepTime.Units & ") or is <= 0." & vbNewLine & vbNewLine & "Entry ignored!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Edit Manipulated Variable")
                                Else
                                    MsgBox("The value you have entered" & vbNewLine & "for " & sVarPath & "'s ramp time" & vbNewLine & "in step " & iStep & " is <= 0." & vbNewLine & vbNewLine & "Entry ignored!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Edit Manipulated Variable")
                                End If

                                bGridInitialise = True
                                cellChange.Value = cellChange.OriginalValue
                                bGridInitialise = False
                            End If
                        ElseIf COData.Cycles(iCycle).Steps(iStep).RefStep <> 0 Then 'Cycle Pack Interacting Variable

                            'refstep is a variable interaction 2 or 4...
                            'you must have a ramp time that is <= the ramp time of the  referenced variable...
                            If (COData.Cycles(iCycle).Steps(COData.Cycles(iCycle).Steps(iStep).RefStep).StepControls.Controlled <> Controlled.TimeControl And CDbl(sNewCellValue) > 0) _
                            Or (COData.Cycles(iCycle).Steps(COData.Cycles(iCycle).Steps(iStep).RefStep).StepControls.Controlled = Controlled.TimeControl And CDbl(sNewCellValue) <= COData.Cycles(iCycle).Steps(COData.Cycles(iCycle).Steps(iStep).RefStep).StepControls.StepTime.Value And CDbl(sNewCellValue) > 0) Then
                                'we are giving a valid ramptime value
                                If oVariable.RampControls.RampTime.Value <> CDbl(sNewCellValue) Then
                                    ' The step numbered RefStep governs here, and its time limit
                                    ' is applied just as for a root dependency.
                                    oVariable.RampControls.RampTime.Value = CDbl(sNewCellValue)
                                    CycleDirty(iCycle, False)
                                End If
                            Else
                                ' The message is chosen by the control mode of the referenced
                                ' step, and the rejected entry is restored under the guard.
                                If COData.Cycles(iCycle).Steps(COData.Cycles(iCycle).Steps(iStep).RefStep).StepControls.Controlled = Controlled.TimeControl Then
                                    MsgBox("The value you have entered" & vbNewLine & "for " & sVarPath & "'s ramp time" & vbNewLine & "in step " & iStep & " does not" & vbNewLine & "correspond with the interacting" & vbNewLine & "time driven step " & COData.Cycles(iCycle).Steps(iStep).RefStep & " (length" & vbNewLine & SigFigFormat(lSigFig, COData.Cycles(iCycle).Steps(COData.Cycles(iCycle).Steps(iStep).RefStep).StepControls.StepTime.Value) & " " & COData.Cycles(iCycle).Steps(COData.Cycles(iCycle).Steps(iStep).RefStep).StepControls.StepTime.Units & ") or is <= 0." & vbNewLine & vbNewLine & "Entry ignored!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Edit Manipulated Variable")
                                Else
                                    MsgBox("The value you have entered" & vbNewLine & "for " & sVarPath & "'s ramp time" & vbNewLine & "in step " & iStep & " is <= 0." & vbNewLine & vbNewLine & "Entry ignored!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Edit Manipulated Variable")
                                End If

                                bGridInitialise = True
                                cellChange.Value = cellChange.OriginalValue
                                bGridInitialise = False
                            End If
                        Else
                            'you must have a ramp time that is consistant with it's step time...
                            If COData.Cycles(iCycle).Steps(iStep).StepControls.Controlled = Controlled.TimeControl Then
                                ' This branch is reached only when RefStep is 0 and the step is
                                ' not condition controlled. The entry failed either because it
                                ' exceeds the step's own StepTime or because it is 0 or less.
                                MsgBox("The value you have entered" & vbNewLine & "for " & sVarPath & "'s ramp time" & vbNewLine & "in step " & iStep & " does not" & vbNewLine & "correspond with the step time" & vbNewLine & " (length " & SigFigFormat(lSigFig, COData.Cycles(iCycle).Steps(iStep).StepControls.StepTime.Value) & " " & COData.Cycles(iCycle).Steps(iStep).StepControls.StepTime.Units & ") or is <= 0." & vbNewLine & vbNewLine & "Entry ignored!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Edit Manipulated Variable")
                            Else
                                MsgBox("The value you have entered" & vbNewLine & "for " & sVarPath & "'s ramp time" & vbNewLine & "in step " & iStep & " is <= 0." & vbNewLine & vbNewLine & "Entry ignored!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Edit Manipulated Variable")
                            End If
                            bGridInitialise = True
                            cellChange.Value = cellChange.OriginalValue
                            bGridInitialise = False
                        End If

                    Else
                        ' A non-numeric ramp time is refused outright, and the cell is restored
                        ' under the same guard.
                        MsgBox("The value you have entered for the" & vbNewLine & "ramp time of variable " & sVarPath & " in" & vbNewLine & "in step " & iStep & " is not numeric." & vbNewLine & vbNewLine & "Entry ignored!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Edit Manipulated Variable")

                        bGridInitialise = True
                        cellChange.Value = cellChange.OriginalValue
                        bGridInitialise = False
                    End If
            End Select

            oVariable = Nothing

        Catch ex As Exception
            ' An exception, such as a missing cycle, step or row item, is reported through
            ' DisplayError with this handler's name. The cell is not restored here.
            DisplayError("grdManip_AfterCellUpdate")
        End Try


    End Sub

    ''' <summary>
    ''' A right-click shows the full manipulated-variable menu at the pointer. Paste appears only
    ''' when cManipClipboard holds at least one item.
    ''' </summary>
    Private Sub grdManip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdManip.MouseDown

        'Show pop up menu if right click 
        If e.Button = Windows.Forms.MouseButtons.Right Then
            mnuAddVar.Visible = True
            mnuDeleteVar.Visible = True
            mnuManiSep1.Visible = True
            mnuCopyVar.Visible = True
            mnuPasteVar.Visible = Not (cManipClipboard.Count = 0)
            mnuManiSep2.Visible = True
            mnuPrintVar.Visible = True

            ContextMani.Show(grdManip, e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' The shared menu items are kept in step with the grid's visibility. While the grid is hidden,
    ''' only Add and Paste can show, and Paste shows only if the clipboard is not empty. The first
    ''' separator follows Paste. Nothing changes while cManipClipboard is Nothing.
    ''' </summary>
    Private Sub grdManip_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdManip.VisibleChanged

        If Not cManipClipboard Is Nothing Then
            If grdManip.Visible Then
                mnuAddVar.Visible = True
                mnuDeleteVar.Visible = True
                mnuManiSep1.Visible = True
                mnuCopyVar.Visible = True
                mnuPasteVar.Visible = Not (cManipClipboard.Count = 0)
                mnuManiSep2.Visible = True
                mnuPrintVar.Visible = True
            Else
                mnuAddVar.Visible = True
                mnuDeleteVar.Visible = False
                mnuCopyVar.Visible = False
                mnuPasteVar.Visible = Not (cManipClipboard.Count = 0)
                mnuManiSep1.Visible = mnuPasteVar.Visible
                mnuManiSep2.Visible = False
                mnuPrintVar.Visible = False
            End If
        End If

    End Sub

    Private Sub grdManip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdManip.Click
        ' A click hands selection handling to SelectValidCells for this grid.
        SelectValidCells(grdManip)
    End Sub

    Private Sub grdManip_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) Handles grdManip.DoubleClickCell

        ' Edit mode is entered only if the first selected cell allows editing. Double-clicks on
        ' locked cells are ignored.
        If grdManip.Selected.Cells.Count > 0 Then

            If grdManip.Selected.Cells.Item(0).Activation <> Activation.AllowEdit Then
                Exit Sub
            End If

            grdManip.PerformAction(UltraGridAction.EnterEditMode)

        End If

    End Sub

    Private Sub grdManip_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles grdManip.KeyDown
        If Not grdManip.ActiveCell Is Nothing Then

            'To ensure that the user can type inside a cell when
            'just selected without requiring to press F2, F2 is emulated here
            If Not grdManip.ActiveCell.IsInEditMode Then
                Me.grdManip.PerformAction(UltraGridAction.EnterEditMode)
                ' After edit mode is opened, PressKey is given the pressed key's code.
                PressKey(e.KeyCode)
            End If

            If e.KeyData = Keys.Enter Then
                ' Enter leaves edit mode, which commits the edited text. AfterCellUpdate then
                ' validates it.
                grdManip.PerformAction(UltraGridAction.ExitEditMode)
            End If

        End If

    End Sub

    Private Sub grdManip_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles grdManip.DragOver
        ' A drag is accepted as a copy only if the data carries the "Atlas Variable Path Format"
        ' format. Any other drag shows the no-drop effect.
        If e.Data.GetData("Atlas Variable Path Format") Is Nothing Then
            e.Effect = DragDropEffects.None
        Else
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub grdInteraction_AfterCellListCloseUp(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdInteraction.AfterCellListCloseUp
        ' Row X is interaction X and column N is step N. The picked step and this step become
        ' partners in that interaction, and their former partners lose it.
        Dim iCycle As Integer = CurrentCycle()
        ' The column index is the step number and the row index is the interaction number X, both
        ' within the current cycle.
        Dim iStep As Integer = e.Cell.Column.Index
        Dim X As Integer = e.Cell.Row.Index
        Dim iPartner As Integer

        Try
            ' Non-numeric text, such as a blank pick, leaves iPartner at 0, which clears this
            ' step's interaction X.
            If IsNumeric(e.Cell.Text) Then iPartner = CInt(e.Cell.Text)
            With COData.Cycles(iCycle).Steps
                ' InteractingStep may hold a negative value, so Math.Abs is used to find the
                ' actual partner step. Picking the existing partner changes nothing, so the
                ' handler returns early.
                If iPartner = Math.Abs(.Item(iStep).Interactions(X).InteractingStep) Then Exit Sub
                ' The old partner's link is cleared first, so no step is left pointing back at
                ' this one. For example, if step 2 was paired with 4 and step 5 (paired with 6) is
                ' picked, steps 4 and 6 are cleared, and then 2 and 5 are linked to each other.
                If .Item(iStep).Interactions(X).InteractingStep <> 0 Then .Item(Math.Abs(.Item(iStep).Interactions(X).InteractingStep)).Interactions(X).InteractingStep = 0
                If iPartner <> 0 Then
                    If .Item(iPartner).Interactions(X).InteractingStep <> 0 Then .Item(Math.Abs(.Item(iPartner).Interactions(X).InteractingStep)).Interactions(X).InteractingStep = 0
                    ' Both new links are stored as positive step numbers.
                    .Item(iPartner).Interactions(X).InteractingStep = iStep
                End If
                .Item(iStep).Interactions(X).InteractingStep = iPartner
            End With

            ' As for a new step dependency: check, rebuild, then bring the times into line.
            CycleDirty(iCycle, True)
            ' The interactions are checked and redrawn before CheckTimes adjusts step times. Only
            ' after that are the current step's manipulated grid and step controls rebuilt, so
            ' they show the adjusted times.
            COData.CheckInteractions(iCycle)
            BuildInteractions(iCycle)
            COData.CheckTimes(iCycle, Me.ControlContext, AMCurrentVars)
            BuildManipulated(CurrentStep, iCycle)
            ' bStepUpdate is True only while BuildStepControl runs and is reset straight after.
            bStepUpdate = True
            BuildStepControl(CurrentStep, iCycle)
            bStepUpdate = False
        Catch ex As Exception
            DisplayError("grdInteraction_AfterCellListCloseUp")
        End Try
    End Sub

    Private Sub grdInteraction_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) Handles grdInteraction.DoubleClickCell
        ' Only the partner cells can be edited; the header row and column are disabled.
        If e.Cell.Activation = Activation.AllowEdit Then grdInteraction.PerformAction(UltraGridAction.EnterEditMode)
    End Sub

    Private Sub grdInteraction_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdInteraction.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click on the interaction grid shows only the print context menu.
            ContextPrintI.Show(grdInteraction, e.X, e.Y)
        End If
    End Sub

#End Region

End Class
