' Stand-in for the outside grid control library: only the members CycleOrganizer calls.
' The grid shows its DataTable in a DataGridView docked inside it and raises its events from
' that DataGridView's edits, clicks and keys.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinGrid

    Public Enum UltraGridAction
        EnterEditMode
        ExitEditMode
    End Enum

    Public Class CellEventArgs
        Inherits EventArgs

        Public ReadOnly Property Cell As UltraGridCell

        Public Sub New(ByVal cell As UltraGridCell)
            Me.Cell = cell
        End Sub
    End Class

    Public Class DoubleClickCellEventArgs
        Inherits CellEventArgs

        Public Sub New(ByVal cell As UltraGridCell)
            MyBase.New(cell)
        End Sub
    End Class

    Public Class UltraGrid
        Inherits Control
        Implements ISupportInitialize

        ' Draws the rows and takes the user's input; tests drive the grid through it.
        Friend WithEvents Inner As New DataGridView()
        Private table As DataTable
        Private rowList As New RowsCollection(New List(Of UltraGridRow)())

        Public Event AfterCellUpdate As EventHandler(Of CellEventArgs)
        Public Event AfterCellListCloseUp As EventHandler(Of CellEventArgs)
        Public Event DoubleClickCell As EventHandler(Of DoubleClickCellEventArgs)

        Public Sub New()
            DisplayLayout = New UltraGridLayout(Me)
            Selected = New Selected(Me)
            Inner.Dock = DockStyle.Fill
            Inner.AllowUserToAddRows = False
            Inner.AllowUserToDeleteRows = False
            Inner.RowHeadersVisible = False
            Inner.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            Inner.EditMode = DataGridViewEditMode.EditOnEnter
            ' Under Mono a binding context created later by the form would make the inner grid
            ' rebind and jump to its first cell; with its own it never does.
            Inner.BindingContext = New BindingContext()
            Controls.Add(Inner)
        End Sub

        Public ReadOnly Property DisplayLayout As UltraGridLayout
        Public ReadOnly Property Selected As Selected
        ' No layout is ever saved, so clearing leaves the grid as it is.
        Public ReadOnly Property Layouts As New Collection(Of UltraGridLayout)()

        Public ReadOnly Property Rows As RowsCollection
            Get
                Return rowList
            End Get
        End Property

        ' A DataTable fills the grid with its columns and rows; anything else empties it.
        Public Property DataSource As Object
            Get
                Return table
            End Get
            Set(ByVal value As Object)
                Inner.CancelEdit()
                Inner.CurrentCell = Nothing
                Inner.Rows.Clear()
                Inner.Columns.Clear()
                table = TryCast(value, DataTable)
                Dim columns As New List(Of UltraGridColumn)()
                Dim rows As New List(Of UltraGridRow)()
                If table IsNot Nothing Then
                    For Each source As DataColumn In table.Columns
                        Inner.Columns.Add(New DataGridViewTextBoxColumn() With {.HeaderText = source.Caption, .SortMode = DataGridViewColumnSortMode.NotSortable})
                        columns.Add(New UltraGridColumn(Me, columns.Count))
                    Next
                    For Each source As DataRow In table.Rows
                        rows.Add(New UltraGridRow(Me, rows.Count, columns))
                    Next
                End If
                DisplayLayout.Bands(0).Columns = New ColumnsCollection(columns)
                rowList = New RowsCollection(rows)
                If rows.Count = 0 OrElse columns.Count = 0 Then Return
                ' Adding rows makes the first cell current, and opens it when a click edits; the
                ' caller picks the active cell, so neither is kept.
                Dim mode As DataGridViewEditMode = Inner.EditMode
                Inner.EditMode = DataGridViewEditMode.EditProgrammatically
                Inner.Rows.Add(rows.Count)
                Inner.CurrentCell = Nothing
                Inner.EditMode = mode
                For Each row As UltraGridRow In rows
                    For Each cell As UltraGridCell In row.Cells
                        cell.Show()
                    Next
                Next
            End Set
        End Property

        Friend ReadOnly Property Data As DataTable
            Get
                Return table
            End Get
        End Property

        Public ReadOnly Property ActiveCell As UltraGridCell
            Get
                Dim at As Point = Inner.CurrentCellAddress
                If at.Y < 0 OrElse at.X < 0 Then Return Nothing
                Return Rows(at.Y).Cells(at.X)
            End Get
        End Property

        Public Function PerformAction(ByVal action As UltraGridAction) As Boolean
            If action = UltraGridAction.EnterEditMode Then Return Inner.BeginEdit(True)
            Return Inner.EndEdit()
        End Function

        Public Overrides Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
            Set(ByVal value As Boolean)
                MyBase.AllowDrop = value
                Inner.AllowDrop = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Sub Inner_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles Inner.CellBeginEdit
            Rows(e.RowIndex).Cells(e.ColumnIndex).BeginEdit()
        End Sub

        ' The edit is over: a changed value goes to the DataTable and AfterCellUpdate is raised.
        Private Sub Inner_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles Inner.CellEndEdit
            Dim cell As UltraGridCell = Rows(e.RowIndex).Cells(e.ColumnIndex)
            If cell.CommitEdit() Then RaiseEvent AfterCellUpdate(Me, New CellEventArgs(cell))
            cell.EndEdit()
        End Sub

        ' The inner grid reuses its editors, so handlers are removed before they are added again.
        Private Sub Inner_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles Inner.EditingControlShowing
            RemoveHandler e.Control.KeyDown, AddressOf Editor_KeyDown
            AddHandler e.Control.KeyDown, AddressOf Editor_KeyDown
            Dim list As ComboBox = TryCast(e.Control, ComboBox)
            If list Is Nothing Then Return
            RemoveHandler list.DropDownClosed, AddressOf List_DropDownClosed
            AddHandler list.DropDownClosed, AddressOf List_DropDownClosed
        End Sub

        ' Enter in the editor commits the edit (Mono's grid leaves the cell editing).
        Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter AndAlso Inner.IsCurrentCellInEditMode Then Inner.EndEdit()
        End Sub

        ' Raised while the picked item is still only in the editor, so the cell's Value is the old one.
        Private Sub List_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent AfterCellListCloseUp(Me, New CellEventArgs(ActiveCell))
        End Sub

        Private Sub Inner_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles Inner.CellMouseDoubleClick
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            RaiseEvent DoubleClickCell(Me, New DoubleClickCellEventArgs(Rows(e.RowIndex).Cells(e.ColumnIndex)))
        End Sub

        ' The inner grid fills this control, so its coordinates are this control's too.
        Private Sub Inner_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Inner.Click
            OnClick(e)
        End Sub

        Private Sub Inner_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Inner.MouseDown
            OnMouseDown(e)
        End Sub

        Private Sub Inner_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Inner.KeyDown
            OnKeyDown(e)
        End Sub

        Private Sub Inner_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles Inner.DragOver
            OnDragOver(e)
        End Sub
    End Class

    ' What the user has selected in the grid: whole rows, and single cells outside them.
    Public Class Selected
        Private ReadOnly grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            Me.grid = grid
        End Sub

        Public ReadOnly Property Rows As RowsCollection
            Get
                Return New RowsCollection(grid.Rows.Where(Function(r) r.Selected).ToList())
            End Get
        End Property

        Public ReadOnly Property Cells As ReadOnlyCollection(Of UltraGridCell)
            Get
                Return grid.Rows.Where(Function(r) Not r.Selected).SelectMany(Function(r) r.Cells).Where(Function(c) c.Selected).ToList().AsReadOnly()
            End Get
        End Property
    End Class

End Namespace
