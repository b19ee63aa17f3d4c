' Backs the manipulated-variables grid (grdManip) of CycleOrganizer. It builds drop-down lists for
' the units and ramp-type columns, stores the user's choice when one of those drop-downs closes,
' and repaints the ramp target and ramp time cells. Edits go straight into the ManipVar objects
' held in COData, found by the cycle and step packed into each column's Tag and by the grid row
' index. GetVariablesForUnits and both list builders read the shared iRow and iCol fields, so
' these must point at the edited cell before they are called. Option Compare Text makes every
' string equality below case-insensitive, including units and ramp-type matching.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Form
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.Runtime.InteropServices
Imports ADSIMShared.General

Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

#Region " Private Declarations "

    ''' <summary>
    ''' Returns the variable object for row iRow of the current step; CreateUnitsItems reads its
    ''' valid units from it. Outside CSS mode the stored VarPath is resolved directly. In CSS mode
    ''' the path is mapped through cCSSSpecVars, and its "*" placeholder is filled with CurrentStep
    ''' when the model switch is on, otherwise with 1.
    ''' </summary>
    Private Function GetVariablesForUnits() As Object
        If Not bIsCSS Then
            Return AMCurrentVars.Resolve(COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated(iRow).VarPath)
        Else

            If oFlow.Global.CSSModelSwitchOn.Value Then

                Return oFlow.Resolve(Replace(cCSSSpecVars(COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated(iRow).VarPath), "*", CStr(CurrentStep)))


            Else

                Return oFlow.Resolve(Replace(cCSSSpecVars(COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated(iRow).VarPath), "*", "1"))

            End If

        End If
    End Function

    ''' <summary>
    ''' Builds a drop-down of the variable's valid units and attaches it to the single cell at iRow,
    ''' iCol rather than to the whole column, since each row's variable can allow different units.
    ''' </summary>
    Private Sub CreateUnitsItems(ByVal oVar As Object)
        Dim sValue As String = String.Empty
        Dim vlCol As ValueList
        Dim sValList As String = String.Empty
        Dim oGrid As UltraGrid = grdManip
        ' The key joins the row's first cell value with the column caption, so each variable gets
        ' its own list, and reopening the same cell reuses and refills that list instead of adding
        ' a duplicate.
        sValList = oGrid.Rows(iRow).Cells(0).Value.ToString & oGrid.DisplayLayout.Bands(0).Columns(iCol).Header.Caption
        If oGrid.DisplayLayout.ValueLists.Exists(sValList) Then
            vlCol = oGrid.DisplayLayout.ValueLists(sValList)
        Else
            vlCol = oGrid.DisplayLayout.ValueLists.Add(sValList)
        End If
        ' If filling fails, the error is shown, but the list, possibly only partly filled, is
        ' still attached below.
        Try
            vlCol.ValueListItems.Clear()
            ' oVar is late-bound under Option Strict Off, so ValidValues("Units") only has to
            ' return something enumerable whose items convert to String.
            For Each sValue In oVar.ValidValues("Units")
                vlCol.ValueListItems.Add(sValue, sValue)
            Next
        Catch ex As Exception
            Dim sError As String = ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace
            MsgBox("Unhandled exception: " & vbNewLine & sError)
        End Try
        oGrid.Rows(iRow).Cells(iCol).ValueList = vlCol
        oGrid.Rows(iRow).Cells(iCol).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
        oGrid.DisplayLayout.Bands(0).Columns(iCol).ButtonDisplayStyle = ButtonDisplayStyle.OnCellActivate
        oGrid = Nothing
    End Sub

    ''' <summary>
    ''' Unlike the units list, this one is keyed by caption alone and attached to the whole column
    ''' at iCol, because every row offers the same three ramp choices.
    ''' </summary>
    Private Sub CreateRampedItems()
        Dim sValue As String = String.Empty
        Dim vlCol As ValueList
        Dim sValList As String = String.Empty
        Dim oGrid As UltraGrid = grdManip

        sValList = oGrid.DisplayLayout.Bands(0).Columns(iCol).Header.Caption
        If oGrid.DisplayLayout.ValueLists.Exists(sValList) Then
            vlCol = oGrid.DisplayLayout.ValueLists(sValList)
        Else
            vlCol = oGrid.DisplayLayout.ValueLists.Add(sValList)
        End If
        Try
            vlCol.ValueListItems.Clear()
            ' Display text and data value are the same string, which lets the close-up handler
            ' match the cell text against these constants.
            vlCol.ValueListItems.Add(RAMPLED_NO, RAMPLED_NO)
            vlCol.ValueListItems.Add(RAMPLED_LINEAR, RAMPLED_LINEAR)
            vlCol.ValueListItems.Add(RAMPLED_S, RAMPLED_S)
        Catch ex As Exception
            Dim sError As String = ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace
            MsgBox("Unhandled exception: " & vbNewLine & sError)
        End Try
        oGrid.DisplayLayout.Bands(0).Columns(iCol).ValueList = vlCol
        oGrid.DisplayLayout.Bands(0).Columns(iCol).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
        oGrid.DisplayLayout.Bands(0).Columns(iCol).ButtonDisplayStyle = ButtonDisplayStyle.OnCellActivate
        oGrid = Nothing
    End Sub

    ' Save Manipulated variables rampTime value and Cell Value in collections and pass by VarPath to CycleData row, column objects.
    Private Sub grdManip_AfterCellListCloseUp(sender As System.Object, e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles grdManip.AfterCellListCloseUp
        Dim PV As ManipVar
        Dim sVarPath As String
        Dim dCValue As Double
        Dim nCycle As Integer, nStep As Integer, nToolIDLen As Integer
        Dim nRampType As Integer
        Dim sUnits As String = String.Empty
        Dim sCVal As String = String.Empty
        Dim vValue As Object
        Dim bRampTypeSelect As Boolean
        Dim sPathForUOM As String = String.Empty
        Dim nRow As Integer
        Dim nCol As Integer

        Try
            nRow = e.Cell.Row.Index
            nCol = e.Cell.Column.Index
            sUnits = e.Cell.Text
            sCVal = e.Cell.Value.ToString
            ' A column without a Tag is not bound to a cycle and step, so nothing is saved.
            If e.Cell.Column.Tag = "" Then Exit Sub
            ' The Tag has the form "cycle|step". For "3|7", InStr gives 2, Left takes "3", and Mid
            ' from position 3 takes "7". A Tag with no bar makes nToolIDLen 0, so Left gets length
            ' -1 and raises, which lands in the Catch.
            nToolIDLen = InStr(1, CStr(e.Cell.Column.Tag), "|")
            nCycle = CInt(Strings.Left(CStr(e.Cell.Column.Tag), nToolIDLen - 1))
            nStep = CInt(Mid(CStr(e.Cell.Column.Tag), nToolIDLen + 1))
            ' The grid row index is used directly as the index into the step's Manipulated
            ' collection, so row order must match collection order.
            PV = COData.Cycles(nCycle).Steps(nStep).Manipulated(nRow)
            sVarPath = PV.VarPath
            Select Case nCol
                ' For this column, sUnits holds the newly chosen units text.
                Case 2 ' Units
                    ' Choosing the units already stored changes nothing; the comparison is
                    ' case-insensitive.
                    If sUnits = PV.Units Then
                        Exit Sub
                    End If

                    ' Same resolution rule as GetVariablesForUnits, but it uses the step from the
                    ' column Tag rather than CurrentStep.
                    If Not bIsCSS Then
                        vValue = AMCurrentVars.Resolve(sVarPath)
                    Else
                        If oFlow.Global.CSSModelSwitchOn.Value Then
                            vValue = oFlow.Resolve(Replace(cCSSSpecVars(sVarPath), "*", CStr(nStep)))
                        Else
                            vValue = oFlow.Resolve(Replace(cCSSSpecVars(sVarPath), "*", "1"))
                        End If
                    End If

                    ' The value is converted in two hops, from the old units to the base unit and
                    ' then from the base unit to the new units. Both hops must run while PV.Units
                    ' still holds the old units, which is why PV.Units is assigned only after
                    ' them.
                    dCValue = vValue.ConvertToBaseUOM(PV.Value, PV.Units)
                    PV.Value = vValue.ConvertFromBaseUOM(dCValue, sUnits)
                    ' Cell 1 shows the value. It is patched in place, and this branch does not
                    ' rebuild the grid.
                    grdManip.Rows(nRow).Cells(1).Value = SigFigFormat(lSigFig, PV.Value)

                    ' Set RampTarget
                    If PV.RampControls.RampType Then
                        ' A nonzero RampType counts as True here. The ramp target in cell 5 goes
                        ' through the same two conversion hops.
                        dCValue = vValue.ConvertToBaseUOM(PV.RampControls.TargetValue, PV.Units)
                        PV.RampControls.TargetValue = vValue.ConvertFromBaseUOM(dCValue, sUnits)
                        grdManip.Rows(nRow).Cells(5).Value = SigFigFormat(lSigFig, PV.RampControls.TargetValue)
                    End If

                    PV.Units = sUnits
                    ' Set New Conversion Factors
                    If Not bIsCSS Then
                        ' The stored multiplier and offset are refreshed for the new units so
                        ' later conversions use them. In CSS mode they come from the mapped path
                        ' with the same "*" substitution.
                        PV.UOMMult = AMCurrentVars.GetUOMMultiplier(PV.VarPath, PV.Units)
                        PV.UOMOffset = AMCurrentVars.GetUOMOffset(PV.VarPath, PV.Units)
                    Else
                        If oFlow.Global.CSSModelSwitchOn.Value Then
                            sPathForUOM = Replace(cCSSSpecVars(PV.VarPath), "*", CStr(nStep))
                        Else
                            sPathForUOM = Replace(cCSSSpecVars(PV.VarPath), "*", "1")
                        End If
                        PV.UOMMult = GetUOMMultiplier(ControlContext, sPathForUOM, PV.Units)
                        PV.UOMOffset = GetUOMOffset(ControlContext, sPathForUOM, PV.Units)
                    End If

                    vValue = Nothing
                    ' Records that cycle nCycle has changed.
                    CycleDirty(nCycle, False)

                ' Save RampType 
                Case 4 ' Ramp Type
                    ' sUnits here holds the chosen ramp-type text. It is matched
                    ' case-insensitively to the three list items to give 0, 1 or 2, and any other
                    ' text leaves the data untouched.
                    Select Case sUnits
                        Case RAMPLED_NO
                            nRampType = 0
                        Case RAMPLED_LINEAR
                            nRampType = 1
                        Case RAMPLED_S
                            nRampType = 2
                        Case Else
                            Exit Sub
                    End Select
                    ' Reselecting the current ramp type neither marks the cycle changed nor
                    ' rebuilds the grid.
                    If nRampType = PV.RampControls.RampType Then Exit Sub
                    CycleDirty(CurrentCycle(), True)
                    ' True only when moving from no ramp to a ramp. Switching between linear and S
                    ' keeps the existing target and ramp time.
                    bRampTypeSelect = ((PV.RampControls.RampType = 0) And (nRampType <> 0))
                    PV.RampControls.RampType = nRampType
                    If (PV.RampControls.RampType) Then
                        ' The first warning appears when the step is in an interaction, or when it
                        ' is condition-controlled with a dependent step and PresentP is false for
                        ' it. Otherwise any other nonzero Controlled value gets the event-driven
                        ' warning. Neither warning stops the change.
                        If (COData.Cycles(nCycle).Steps(nStep).Interactions.Present Or _
                            (COData.Cycles(nCycle).Steps(nStep).StepControls.Controlled = Controlled.CondControl And COData.Cycles(nCycle).Steps(nStep).StepControls.DependentStep <> 0 And (Not COData.Cycles(nCycle).Steps(nStep).Interactions.PresentP(nStep)))) Then
                            MsgBox("You are adding a ramp to a step" & vbCrLf & "involved in an interaction or that is" & vbCrLf & "dependent on another step." & vbCrLf & vbCrLf & "Caution must be exercised" & vbCrLf & "with ramp times!", MsgBoxStyle.Exclamation, "Activate Ramp")
                        Else
                            If COData.Cycles(nCycle).Steps(nStep).StepControls.Controlled Then
                                MsgBox("You are adding a ramp to an" & vbCrLf & "event driven step." & vbCrLf & vbCrLf & "Caution must be exercised" & vbCrLf & "with ramp times!", MsgBoxStyle.Exclamation, "Activate Ramp")
                            End If
                        End If
                    End If
                    If bRampTypeSelect Then
                        ' A new ramp starts with its target equal to the current value, so at
                        ' first the ramp does not move the variable.
                        PV.RampControls.TargetValue = PV.Value

                        ' Ramp time takes the governing step's time when that step is
                        ' time-controlled, and 0 otherwise. Units, base unit, multiplier and
                        ' offset are copied from the step time in every case, so later conversions
                        ' of the ramp time work.
                        If COData.Interactions.Count <= 0 Then
                            If COData.Cycles(nCycle).Steps(nStep).StepControls.Controlled = Controlled.TimeControl Then
                                PV.RampControls.RampTime.Value = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.Value
                                PV.RampControls.RampTime.Units = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.Units
                                PV.RampControls.RampTime.BaseUOM = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.BaseUOM
                                PV.RampControls.RampTime.UOMMult = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.UOMMult
                                PV.RampControls.RampTime.UOMOffset = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.UOMOffset
                            Else
                                PV.RampControls.RampTime.Value = 0.0#
                                PV.RampControls.RampTime.Units = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.Units
                                PV.RampControls.RampTime.BaseUOM = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.BaseUOM
                                PV.RampControls.RampTime.UOMMult = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.UOMMult
                                PV.RampControls.RampTime.UOMOffset = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.UOMOffset
                            End If
                        Else
                            ' When interactions exist and the step has a RefStep above 0, the ramp
                            ' time comes from the referenced step in the same cycle rather than
                            ' from this step.
                            If COData.Cycles(nCycle).Steps(nStep).RefStep > 0 Then
                                If COData.Cycles(nCycle).Steps(COData.Cycles(nCycle).Steps(nStep).RefStep).StepControls.Controlled = Controlled.TimeControl Then
                                    PV.RampControls.RampTime.Value = COData.Cycles(nCycle).Steps(COData.Cycles(nCycle).Steps(nStep).RefStep).StepControls.StepTime.Value
                                    PV.RampControls.RampTime.Units = COData.Cycles(nCycle).Steps(COData.Cycles(nCycle).Steps(nStep).RefStep).StepControls.StepTime.Units
                                    PV.RampControls.RampTime.BaseUOM = COData.Cycles(nCycle).Steps(COData.Cycles(nCycle).Steps(nStep).RefStep).StepControls.StepTime.BaseUOM
                                    PV.RampControls.RampTime.UOMMult = COData.Cycles(nCycle).Steps(COData.Cycles(nCycle).Steps(nStep).RefStep).StepControls.StepTime.UOMMult
                                    PV.RampControls.RampTime.UOMOffset = COData.Cycles(nCycle).Steps(COData.Cycles(nCycle).Steps(nStep).RefStep).StepControls.StepTime.UOMOffset
                                Else
                                    PV.RampControls.RampTime.Value = 0.0#
                                    PV.RampControls.RampTime.Units = COData.Cycles(nCycle).Steps(COData.Cycles(nCycle).Steps(nStep).RefStep).StepControls.StepTime.Units
                                    PV.RampControls.RampTime.BaseUOM = COData.Cycles(nCycle).Steps(COData.Cycles(nCycle).Steps(nStep).RefStep).StepControls.StepTime.BaseUOM
                                    PV.RampControls.RampTime.UOMMult = COData.Cycles(nCycle).Steps(COData.Cycles(nCycle).Steps(nStep).RefStep).StepControls.StepTime.UOMMult
                                    PV.RampControls.RampTime.UOMOffset = COData.Cycles(nCycle).Steps(COData.Cycles(nCycle).Steps(nStep).RefStep).StepControls.StepTime.UOMOffset
                                End If
                            Else
                                ' Without a RefStep, a condition-controlled step with a dependent
                                ' step copies its own step time, as a time-controlled step does;
                                ' any other step gets 0.
                                If COData.Cycles(nCycle).Steps(nStep).StepControls.Controlled = Controlled.CondControl And COData.Cycles(nCycle).Steps(nStep).StepControls.DependentStep <> 0 Then
                                    PV.RampControls.RampTime.Value = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.Value
                                    PV.RampControls.RampTime.Units = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.Units
                                    PV.RampControls.RampTime.BaseUOM = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.BaseUOM
                                    PV.RampControls.RampTime.UOMMult = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.UOMMult
                                    PV.RampControls.RampTime.UOMOffset = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.UOMOffset
                                Else
                                    If COData.Cycles(nCycle).Steps(nStep).StepControls.Controlled = Controlled.TimeControl Then
                                        PV.RampControls.RampTime.Value = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.Value
                                        PV.RampControls.RampTime.Units = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.Units
                                        PV.RampControls.RampTime.BaseUOM = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.BaseUOM
                                        PV.RampControls.RampTime.UOMMult = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.UOMMult
                                        PV.RampControls.RampTime.UOMOffset = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.UOMOffset
                                    Else
                                        PV.RampControls.RampTime.Value = 0.0#
                                        PV.RampControls.RampTime.Units = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.Units
                                        PV.RampControls.RampTime.BaseUOM = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.BaseUOM
                                        PV.RampControls.RampTime.UOMMult = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.UOMMult
                                        PV.RampControls.RampTime.UOMOffset = COData.Cycles(nCycle).Steps(nStep).StepControls.StepTime.UOMOffset
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Only the ramp-type branch rebuilds the step's rows, so the ramp columns fill
                    ' in or clear. The units branch patched its cells directly.
                    BuildManipulated(nStep, nCycle)
            End Select

        Catch ex As Exception
            ' Any error, including a malformed Tag, is reported and the event ends without
            ' rethrowing.
            DisplayError("grdManip_AfterCellListCloseUp")
        End Try
    End Sub


    ''' <summary>
    ''' Rewrites only the ramp target and ramp time cells for every manipulated variable of the
    ''' given step, leaving the other columns as they are. The grid is hidden while the cells are
    ''' rewritten, then refreshed, resized and shown again.
    ''' </summary>
    Private Sub UpdateManipulatedRampFields(ByVal StepNum As Integer, ByVal CycleNum As Integer)
        Dim PV As ManipVar
        Dim Grid As Infragistics.Win.UltraWinGrid.UltraGrid

        Try
            Grid = grdManip
            Grid.Visible = False

            ' The row position is reset once; for each variable, the column position is set to 5
            ' before writing. The target goes into that row's column 5 and the ramp time into the
            ' next column, and rows without a ramp get empty strings in both.
            ResetRowIndex()
            For Each PV In COData.Cycles(CycleNum).Steps(StepNum).Manipulated
                ResetColumnIndexToNumber(5)

                If PV.RampControls.RampType Then
                    DecorateCellsForNextRow(grdManip, SigFigFormat(lSigFig, PV.RampControls.TargetValue), True)
                Else
                    DecorateCellsForNextRow(grdManip, "", True)
                End If
                If PV.RampControls.RampType Then
                    DecorateCellsForNextColumn(grdManip, SigFigFormat(lSigFig, PV.RampControls.RampTime.Value), True)
                Else
                    DecorateCellsForNextColumn(grdManip, "", True)
                End If
                ' Lets pending window messages run between rows while the grid is hidden.
                Application.DoEvents()

            Next PV
            grdManip.Refresh()
            ResizeGrid(grdManip)
            Grid.Visible = True

            Grid = Nothing

        Catch ex As Exception
            DisplayError("UpdateManipulatedGridRampFields")
        End Try
    End Sub

#End Region

End Class
