' Supports a cycle organizer control by removing a cycle's generated flowsheet tasks and clearing
' its flags, widening variable bounds, reading the selected cycle and step tabs, and filling and
' styling UltraGrid cells. Grid filling works through a shared cursor, iRow and iCol. The Reset
' and Increase helpers move that cursor, and the Decorate helpers then write at it, so each pass
' must start with a reset. GetUnderlyingDatatable builds a blank string table for a grid, and
' PresetGrid then fixes and greys its leading rows and columns. The unit helpers resolve a
' variable on the flowsheet and call ConvertToBaseUOM at 0 and 1 to get an offset and a
' multiplier.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ADSIMShared
Imports ADSIMShared.General
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports System
Imports System.Drawing
Imports System.Data
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Does nothing unless the cycle is marked Generated. Any exception goes to DisplayError, and
    ''' the flags can then stay set even though some tasks are already gone.
    ''' </summary>
    Private Sub KillCycleTask(ByVal CycleNum As Integer)
        Try
            If COData.Cycles(CycleNum).TaskControls.Generated Then
                With COData.Cycles(CycleNum)
                    Dim oTemp As Object
                    Dim sTaskname As String = "Cycle" & CycleNum

                    ' In this first pass the exact name "Cycle<n>" is deleted only when that task
                    ' is an event task.
                    For Each oTemp In oFlow.Tasks
                        If oTemp.Name = sTaskname And oTemp.IsEventTask Then
                            oFlow.DeleteTask(sTaskname)
                        End If
                    Next
                    ' Lets pending window messages run between the two deletion passes and again
                    ' before the flags are cleared.
                    Application.DoEvents()
                    For Each oTemp In oFlow.Tasks
                        ' Only names longer than "Cycle<n>" that start with it are removed here,
                        ' and not those that go on with a digit, which belong to cycle 10 and up.
                        ' The exact name is left to the first loop, which also requires
                        ' IsEventTask. With Option Compare Text the prefix test ignores case.
                        If Len(oTemp.Name) > Len(sTaskname) AndAlso Not Char.IsDigit(oTemp.Name, Len(sTaskname)) Then
                            ' For cycle 1, "Cycle1Step2" is deleted here, while "Cycle12" is
                            ' skipped because the character after "Cycle1" is a digit.
                            If Microsoft.VisualBasic.Left(oTemp.Name, Len(sTaskname)) = sTaskname Then
                                oFlow.DeleteTask(oTemp.Name)
                            End If
                        End If
                    Next
                    Application.DoEvents()
                    ' Clears the flags only after both passes, and clears them in COData and in
                    ' ControlContext.Cycle_Data, so both hold the same state.
                    .TaskControls.Activated = False
                    .TaskControls.Generated = False
                    ControlContext.Cycle_Data(CycleNum).Generated.value = False
                    ControlContext.Cycle_Data(CycleNum).ActiveCycle.value = False
                End With
            End If
        Catch ex As Exception
            DisplayError("KillCycleTask")
        End Try
    End Sub

    ''' <summary>
    ''' Widens the lower or upper bound of every variable of the same type as sVarPath, in sUnits,
    ''' so that dValue lies within them. A bound that already takes the value is left alone.
    ''' </summary>
    Private Sub ModifyBounds(ByVal sVarPath As String, ByVal dValue As Double, ByVal sUnits As String)
        Dim oVar As Object
        Dim sType As String

        ' In CSS mode the path is first looked up in cCSSSpecVars, and each "*" becomes "1", so
        ' the type comes from the first instance.
        If bIsCSS Then sVarPath = Replace(cCSSSpecVars(sVarPath), "*", "1")
        sType = oFlow.Resolve(sVarPath).TypeName
        ' Scans every variable matched by "~" and changes only those with the same TypeName.
        ' Example: bounds 0 to 100 with dValue 120 raise Upper to 120; dValue 50 changes nothing.
        For Each oVar In oFlow.FindMatchingVariables("~")
            If oVar.TypeName = sType Then
                If dValue < oVar.Lower(sUnits) Then oVar.Lower(sUnits) = dValue
                If dValue > oVar.Upper(sUnits) Then oVar.Upper(sUnits) = dValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the 1-based tab index, or 0 when no tab is selected because the Integer result is
    ''' never assigned.
    ''' </summary>
    Private Function CurrentCycle() As Integer
        'PURPOSE: Identifes the current cycle tab
        If Not tbsCycles.SelectedTab Is Nothing Then
            CurrentCycle = tbsCycles.SelectedIndex + 1
        End If
    End Function
    ''' <summary>
    ''' Like CurrentCycle, this is 1-based and returns 0 when no step tab is selected.
    ''' </summary>
    Private Function CurrentStep() As Integer
        'PURPOSE: Identifes the current step tab
        If Not tbsSteps.SelectedTab Is Nothing Then
            CurrentStep = tbsSteps.SelectedIndex + 1
        End If
    End Function
    Private Sub EnableCycleItems(ByVal state As Boolean)
        'PURPOSE: Adjust the Menus and tool bar items as well as the Tab control
        MIOptions.Enabled = state
        MINew.Enabled = state
        MIGenerate.Enabled = state
        MIActivate.Enabled = state
        tbrMain_Cycle.Enabled = state
    End Sub

    ''' <summary>
    ''' Sends a key-down and then a key-up (&amp;H2 is the key-up flag and &amp;H1 the extended-key
    ''' flag) through keybd_event with the same scan code.
    ''' </summary>
    Public Sub PressKey(ByVal keyCode As Byte)
        keybd_event(keyCode, &H45, &H1, 0)
        keybd_event(keyCode, &H45, &H1 Or &H2, 0)
    End Sub

    ''' <summary>
    ''' Writes at the current iRow and iCol without moving the cursor.
    ''' </summary>
    Private Sub DecorateCurrentCells(ByVal grd As UltraGrid, ByVal strText As String, ByVal bBackColor As Boolean)
        DecorateCells(grd.Rows(iRow).Cells(iCol), strText, bBackColor)
    End Sub
    ''' <summary>
    ''' Moves the cursor before writing, so the first call after ResetRowIndex writes row 1, not row
    ''' 0.
    ''' </summary>
    Private Sub DecorateCellsForNextRow(ByVal grd As UltraGrid, ByVal strText As String, ByVal bBackColor As Boolean)
        IncreaseRowIndex()
        DecorateCells(grd.Rows(iRow).Cells(iCol), strText, bBackColor)
    End Sub
    ''' <summary>
    ''' Moves one column to the right first. Use ResetColumnIndex or ResetColumnIndexToNumber to
    ''' return to a starting column.
    ''' </summary>
    Private Sub DecorateCellsForNextColumn(ByVal grd As UltraGrid, ByVal strText As String, ByVal bBackColor As Boolean)
        IncreaseColumnIndex()
        DecorateCells(grd.Rows(iRow).Cells(iCol), strText, bBackColor)
    End Sub
    Private Sub ResetRowIndex()
        iRow = 0
    End Sub
    Private Sub ResetColumnIndex()
        iCol = 0
    End Sub
    Private Sub IncreaseRowIndex()
        iRow += 1
    End Sub
    Private Sub IncreaseColumnIndex()
        iCol += 1
    End Sub
    Private Sub ResetColumnIndexToNumber(ByVal number As Integer)
        iCol = number
    End Sub
    ''' <summary>
    ''' Sets only the value. The three-argument overload adds styling and then calls this one.
    ''' </summary>
    Private Sub DecorateCells(ByVal cell As UltraGridCell, ByVal value As String)
        cell.Value = value
    End Sub
    ''' <summary>
    ''' When bBackColor is True the cell is greyed and disabled. Alignment follows IsNumeric: "3.5"
    ''' is right-aligned and "Flow" left-aligned.
    ''' </summary>
    Private Sub DecorateCells(ByVal cell As UltraGridCell, ByVal value As String, ByVal bBackColor As Boolean)
        If bBackColor Then
            cell.Appearance.ForeColor = SystemColors.ControlText
            cell.Appearance.BackColor = SystemColors.Control
            cell.Activation = Activation.Disabled
        End If

        If IsNumeric(value) Then
            cell.Appearance.TextHAlign = HAlign.Right
        Else
            cell.Appearance.TextHAlign = HAlign.Left
        End If

        DecorateCells(cell, value)
    End Sub
    ''' <summary>
    ''' Adds iColCount string columns with empty names, which DataTable fills with default names
    ''' such as Column1, and iRowCount empty rows. Counts of zero give an empty table.
    ''' </summary>
    Private Function GetUnderlyingDatatable(ByVal iRowCount As Integer, _
                                            ByVal iColCount As Integer) As DataTable
        Dim oStorage As New DataTable
        Dim oRow As DataRow
        Dim i, j As Integer

        For i = 0 To iColCount - 1
            oStorage.Columns.Add("", GetType(String))
        Next

        For j = 0 To iRowCount - 1
            oRow = oStorage.NewRow()
            oStorage.Rows.Add(oRow)
        Next

        Return oStorage
    End Function
    ''' <summary>
    ''' Rows 0 to iFixedRows-1 must already exist in the grid, so bind the data first. Only band 0
    ''' columns with an index below iFixedCols are fixed and greyed.
    ''' </summary>
    Private Sub PresetGrid(ByVal grd As UltraGrid, _
                           ByVal iFixedRows As Integer, _
                           ByVal iFixedCols As Integer)
        'PURPOSE: Decorate the grids (suppresses...)
        With grd
            'NOTE: FIXED ROWS
            Dim i, j As Integer
            For i = 0 To iFixedRows - 1
                .Rows(i).Fixed = True
                .Rows(i).CellAppearance.BackColor = SystemColors.Control
                .Rows(i).CellAppearance.ForeColor = SystemColors.ControlText
            Next
            .DisplayLayout.UseFixedHeaders = True

            'NOTE: FIXED COLUMNS
            For j = 0 To .DisplayLayout.Bands(0).Columns.Count - 1
                If j < iFixedCols Then
                    .DisplayLayout.Bands(0).Columns(j).Header.Fixed = True
                    .DisplayLayout.Bands(0).Columns(j).CellAppearance.BackColor = SystemColors.Control
                    .DisplayLayout.Bands(0).Columns(j).CellAppearance.ForeColor = SystemColors.ControlText
                End If
            Next j

            ' Clicking selects a single cell, not the whole row.
            .DisplayLayout.Override.CellClickAction = CellClickAction.CellSelect
            'Note: COLUMN HEADERS
            .DisplayLayout.Bands(0).ColHeadersVisible = False

        End With
    End Sub

    ''' <summary>
    ''' Does nothing unless the active cell is in row 0. In column 0 it selects every row; in any
    ''' other column it selects that column's cell in every row.
    ''' </summary>
    Private Sub SelectValidCells(ByVal grd As UltraGrid)
        With grd
            If Not grd.ActiveCell Is Nothing Then
                'NOTE: THIS HANDLES THE EXCEPTION WHERE AN INVALID CELL
                'HAS  BEEN SELECTED, CAN HAPPEN WHEN ILLBEHAVED USER
                'SELECTS VARIABLE PATH COLUMN THEN KEYS A LONG STRING.
                'INFRA TAKES EVERYTHING THAT DOESNOT MATCH MEASURED
                'OR MANIPULATED ALL OVER, ACTIVATES IT, AND SELECTS THE
                'NEXT COLUMN.  VERY BAD.....
                With grd.ActiveCell
                    If .Row.Index = 0 And .Column.Index = 0 Then
                        Dim objenum As RowEnumerator = grd.Rows.GetEnumerator
                        Dim objrow As UltraGridRow
                        While objenum.MoveNext
                            objrow = objenum.Current
                            objrow.Selected = True
                        End While
                    ElseIf .Row.Index = 0 And .Column.Index > 0 Then
                        Dim objenum As RowEnumerator = grd.Rows.GetEnumerator
                        Dim objrow As UltraGridRow
                        While objenum.MoveNext
                            objrow = objenum.Current
                            objrow.Cells(.Column.Index).Selected = True
                        End While
                    End If
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sets each band 0 column to the width its visible rows need, so rows scrolled out of view do
    ''' not count.
    ''' </summary>
    Private Sub ResizeGrid(ByVal grd As UltraGrid)
        Dim objenum As ColumnEnumerator = grd.DisplayLayout.Bands(0).Columns.GetEnumerator
        Dim objcolumn As UltraGridColumn
        While objenum.MoveNext
            objcolumn = objenum.Current
            objcolumn.Width = objcolumn.CalculateAutoResizeWidth(PerformAutoSizeType.VisibleRows, False)
        End While
    End Sub

    ''' <summary>
    ''' All calls here are late-bound through DataStore, which Option Strict Off permits.
    ''' </summary>
    Private Function GetBaseUOM(ByVal DataStore As Object, ByVal sVarPath As String) As String
        'PURPOSE: Return the SI units (base UOM) of a variable path
        Dim CurrentVar As Object

        With DataStore.Application.Simulation.Flowsheet
            CurrentVar = .Resolve(sVarPath)
            GetBaseUOM = CurrentVar.Units("BaseUnits")
        End With
        CurrentVar = Nothing
    End Function

    ''' <summary>
    ''' Returns the base value of one unit minus the base value of zero. For a unit with base = a*x
    ''' + b, this gives (a+b) - b = a, which drops offsets such as the Fahrenheit zero. Base units
    ''' short-circuit to 1.
    ''' </summary>
    Private Function GetUOMMultiplier(ByVal DataStore As Object, _
                                       ByVal sVarPath As String, _
                                       ByVal sUOM As String) As Double
        Dim CurrentVar As Object
        Dim UOMOffset As Double

        With DataStore.Application.Simulation.Flowsheet
            CurrentVar = .Resolve(sVarPath)
            ' Under Option Compare Text this unit match ignores case.
            If sUOM = CurrentVar.Units("BaseUnits") Then
                GetUOMMultiplier = 1
                Exit Function
            End If
            'NOTE: GIVES US THE BASEUOM VALUE FOR ONE SELECTED UOM
            CurrentVar = CurrentVar.ConvertToBaseUOM(1, sUOM)
        End With

        'Note: TO ACCOUNT FOR THE 32 F MIN UOM, INCREMENTS OPERATION FOR THE ZERO VALUE
        UOMOffset = GetUOMOffset(DataStore, sVarPath, sUOM)
        GetUOMMultiplier = CurrentVar - UOMOffset
        CurrentVar = Nothing
    End Function

    ''' <summary>
    ''' Returns the base value of zero in sUOM, or 0 when sUOM is already the base unit.
    ''' GetUOMMultiplier subtracts this value.
    ''' </summary>
    Private Function GetUOMOffset(ByVal DataStore As Object, _
                                 ByVal sVarPath As String, _
                                 ByVal sUOM As String) As Double
        Dim CurrentVar As Object

        With DataStore.Application.Simulation.Flowsheet
            CurrentVar = .Resolve(sVarPath)
            If sUOM = CurrentVar.Units("BaseUnits") Then
                GetUOMOffset = 0
                Exit Function
            End If
            CurrentVar = CurrentVar.ConvertToBaseUOM(0, sUOM)
        End With
        GetUOMOffset = CurrentVar
        CurrentVar = Nothing
    End Function


    ''' <summary>
    ''' F1 on storeData or on the control opens the "adsref" help at lHelpID.
    ''' </summary>
    Private Sub F1_overall(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.HelpEventArgs) Handles storeData.HelpRequested, Me.HelpRequested
        ControlContext.Application.Simulation.ShowContextHelp("adsref", lHelpID)
    End Sub

    ''' <summary>
    ''' A parameterless delegate type for notifications that ControlContext has changed.
    ''' </summary>
    Public Delegate Sub ControlContextChangeEventHandler()
End Class
