' Stand-in for the outside grid control library: rows, cells and appearances, only the members
' CycleOrganizer calls. Values live in the grid's DataTable; the inner DataGridView shows them.
Imports System.Collections.ObjectModel

Namespace Infragistics.Win

    Public Enum HAlign
        [Default]
        Left
        Right
    End Enum

    ' Colours and alignment written straight into a DataGridView style (cell, row or column).
    Public Class Appearance
        Private ReadOnly style As DataGridViewCellStyle

        Friend Sub New(ByVal style As DataGridViewCellStyle)
            Me.style = style
        End Sub

        Public Property BackColor As Color
            Get
                Return style.BackColor
            End Get
            Set(ByVal value As Color)
                style.BackColor = value
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return style.ForeColor
            End Get
            Set(ByVal value As Color)
                style.ForeColor = value
            End Set
        End Property

        Public Property TextHAlign As HAlign
            Get
                If style.Alignment = DataGridViewContentAlignment.MiddleLeft Then Return HAlign.Left
                If style.Alignment = DataGridViewContentAlignment.MiddleRight Then Return HAlign.Right
                Return HAlign.Default
            End Get
            Set(ByVal value As HAlign)
                If value = HAlign.Left Then
                    style.Alignment = DataGridViewContentAlignment.MiddleLeft
                ElseIf value = HAlign.Right Then
                    style.Alignment = DataGridViewContentAlignment.MiddleRight
                Else
                    style.Alignment = DataGridViewContentAlignment.NotSet
                End If
            End Set
        End Property
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid

    Public Enum Activation
        AllowEdit
        Disabled
    End Enum

    ' The caller walks rows and columns by hand, with MoveNext and Current.
    Public Class ItemEnumerator(Of T)
        Private ReadOnly items As IEnumerator(Of T)

        Friend Sub New(ByVal list As IEnumerable(Of T))
            items = list.GetEnumerator()
        End Sub

        Public Function MoveNext() As Boolean
            Return items.MoveNext()
        End Function

        Public ReadOnly Property Current As T
            Get
                Return items.Current
            End Get
        End Property
    End Class

    Public Class RowEnumerator
        Inherits ItemEnumerator(Of UltraGridRow)

        Friend Sub New(ByVal rows As IEnumerable(Of UltraGridRow))
            MyBase.New(rows)
        End Sub
    End Class

    Public Class RowsCollection
        Inherits ReadOnlyCollection(Of UltraGridRow)

        Friend Sub New(ByVal rows As IList(Of UltraGridRow))
            MyBase.New(rows)
        End Sub

        Public Shadows Function GetEnumerator() As RowEnumerator
            Return New RowEnumerator(Items)
        End Function
    End Class

    Public Class UltraGridRow
        Private ReadOnly grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid, ByVal index As Integer, ByVal columns As IList(Of UltraGridColumn))
            Me.grid = grid
            Me.Index = index
            Cells = columns.Select(Function(c) New UltraGridCell(grid, Me, c)).ToList().AsReadOnly()
        End Sub

        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Cells As ReadOnlyCollection(Of UltraGridCell)

        Private ReadOnly Property GridRow As DataGridViewRow
            Get
                Return grid.Inner.Rows(Index)
            End Get
        End Property

        Public ReadOnly Property CellAppearance As Appearance
            Get
                Return New Appearance(GridRow.DefaultCellStyle)
            End Get
        End Property

        ' A fixed row stays in view when the grid scrolls.
        Public Property Fixed As Boolean
            Get
                Return GridRow.Frozen
            End Get
            Set(ByVal value As Boolean)
                GridRow.Frozen = value
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Return GridRow.Selected
            End Get
            Set(ByVal value As Boolean)
                GridRow.Selected = value
            End Set
        End Property
    End Class

    Public Class UltraGridCell
        Private ReadOnly grid As UltraGrid
        Private cellList As ValueList
        Private cellStyle As ColumnStyle
        Private editing As Boolean
        Private original As Object

        Friend Sub New(ByVal grid As UltraGrid, ByVal row As UltraGridRow, ByVal column As UltraGridColumn)
            Me.grid = grid
            Me.Row = row
            Me.Column = column
        End Sub

        Public ReadOnly Property Row As UltraGridRow
        Public ReadOnly Property Column As UltraGridColumn

        Private ReadOnly Property GridCell As DataGridViewCell
            Get
                Return grid.Inner.Rows(Row.Index).Cells(Column.Index)
            End Get
        End Property

        ' The DataTable value; DBNull when empty. Writing it drops any edit still open in the cell.
        Public Property Value As Object
            Get
                Return grid.Data.Rows(Row.Index)(Column.Index)
            End Get
            Set(ByVal value As Object)
                grid.Data.Rows(Row.Index)(Column.Index) = If(value, DBNull.Value)
                Show()
                If IsInEditMode Then grid.Inner.RefreshEdit()
            End Set
        End Property

        ' The value before the edit being committed; outside an edit, the value itself.
        Public ReadOnly Property OriginalValue As Object
            Get
                Return If(editing, original, Value)
            End Get
        End Property

        ' What the cell shows, or what the user has typed or picked while editing it.
        Public ReadOnly Property Text As String
            Get
                If IsInEditMode Then Return grid.Inner.EditingControl.Text
                Return Shown()
            End Get
        End Property

        Public ReadOnly Property Appearance As Appearance
            Get
                Return New Appearance(GridCell.Style)
            End Get
        End Property

        Public Property Activation As Activation
            Get
                Return If(GridCell.ReadOnly, Activation.Disabled, Activation.AllowEdit)
            End Get
            Set(ByVal value As Activation)
                GridCell.ReadOnly = value <> Activation.AllowEdit
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Return GridCell.Selected
            End Get
            Set(ByVal value As Boolean)
                GridCell.Selected = value
            End Set
        End Property

        Public ReadOnly Property IsInEditMode As Boolean
            Get
                Return grid.Inner.IsCurrentCellInEditMode AndAlso grid.Inner.CurrentCellAddress = New Point(Column.Index, Row.Index)
            End Get
        End Property

        ' The cell's own list, else its column's (with Style DropDownList the cell drops it down).
        Public Property ValueList As ValueList
            Get
                Return If(cellList, Column.ValueList)
            End Get
            Set(ByVal value As ValueList)
                cellList = value
                UpdateEditor()
            End Set
        End Property

        Public Property Style As ColumnStyle
            Get
                Return If(cellStyle = ColumnStyle.Default, Column.Style, cellStyle)
            End Get
            Set(ByVal value As ColumnStyle)
                cellStyle = value
                UpdateEditor()
            End Set
        End Property

        Public Sub Activate()
            grid.Inner.CurrentCell = GridCell
        End Sub

        ' The list the cell drops down, or Nothing when it is edited as text.
        Private ReadOnly Property List As ValueList
            Get
                If Style <> ColumnStyle.DropDownList Then Return Nothing
                Return ValueList
            End Get
        End Property

        Private Function Shown() As String
            If List Is Nothing Then Return Value.ToString()
            Return List.DisplayTextOf(Value)
        End Function

        Friend Sub Show()
            GridCell.Value = Shown()
        End Sub

        ' Puts a drop-down list cell in the inner grid when the cell has a list, a text cell otherwise.
        Friend Sub UpdateEditor()
            Dim old As DataGridViewCell = GridCell
            Dim replacement As DataGridViewCell
            If List IsNot Nothing Then
                Dim combo As New DataGridViewComboBoxCell()
                combo.Items.AddRange(List.ValueListItems.DisplayTexts())
                combo.DisplayStyleForCurrentCellOnly = Column.ButtonDisplayStyle = ButtonDisplayStyle.OnCellActivate
                replacement = combo
            ElseIf TypeOf old Is DataGridViewComboBoxCell Then
                replacement = New DataGridViewTextBoxCell()
            Else
                Return
            End If
            replacement.Style = old.Style
            replacement.ReadOnly = old.ReadOnly
            Dim cells As DataGridViewCellCollection = grid.Inner.Rows(Row.Index).Cells
            cells(Column.Index) = replacement
            ' Mono inserts here instead of replacing, which leaves the old cell just after the new one.
            If cells.Count > grid.Inner.Columns.Count Then cells.RemoveAt(Column.Index + 1)
            Show()
        End Sub

        Friend Sub BeginEdit()
            original = Value
            editing = True
        End Sub

        ' Stores what the user left in the cell; True when that changed the value.
        Friend Function CommitEdit() As Boolean
            Dim entered As String = Convert.ToString(GridCell.Value)
            If entered = Shown() Then Return False
            grid.Data.Rows(Row.Index)(Column.Index) = If(List Is Nothing, entered, List.DataValueOf(entered))
            Show()
            Return True
        End Function

        Friend Sub EndEdit()
            editing = False
            original = Nothing
        End Sub
    End Class

End Namespace
