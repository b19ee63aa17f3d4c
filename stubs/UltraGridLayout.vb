' Stand-in for the outside grid control library: layout, band, columns and value lists, only the
' members CycleOrganizer calls. Column settings are written straight into the inner DataGridView.
Imports System.Collections.ObjectModel

Namespace Infragistics.Win

    ' Items a drop-down cell offers: a data value stored in the cell and the text the list shows.
    Public Class ValueList
        Public ReadOnly Property ValueListItems As New ValueListItemsCollection()

        Friend Function DisplayTextOf(ByVal dataValue As Object) As String
            For Each item As KeyValuePair(Of Object, String) In ValueListItems.Items
                If Equals(item.Key, dataValue) Then Return item.Value
            Next
            Return dataValue.ToString()
        End Function

        Friend Function DataValueOf(ByVal displayText As String) As Object
            For Each item As KeyValuePair(Of Object, String) In ValueListItems.Items
                If item.Value = displayText Then Return item.Key
            Next
            Return displayText
        End Function
    End Class

    Public Class ValueListItemsCollection
        Friend ReadOnly Items As New List(Of KeyValuePair(Of Object, String))()

        Public Sub Clear()
            Items.Clear()
        End Sub

        Public Sub Add(ByVal dataValue As Object, ByVal displayText As String)
            Items.Add(New KeyValuePair(Of Object, String)(dataValue, displayText))
        End Sub

        Friend Function DisplayTexts() As Object()
            Return Items.Select(Function(i) CObj(i.Value)).ToArray()
        End Function
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinGrid

    Public Enum ColumnStyle
        [Default]
        DropDownList
    End Enum

    Public Enum ButtonDisplayStyle
        Always
        OnCellActivate
    End Enum

    ' Every row of the stand-in is visible, so all rows are measured.
    Public Enum PerformAutoSizeType
        VisibleRows
    End Enum

    ' Default: a click starts editing. CellSelect: a click selects; typing or F2 starts editing.
    Public Enum CellClickAction
        [Default]
        CellSelect
    End Enum

    Public Class UltraGridLayout
        Friend Sub New(ByVal grid As UltraGrid)
            Bands = New ReadOnlyCollection(Of UltraGridBand)({New UltraGridBand(grid)})
            Override = New UltraGridOverride(grid)
        End Sub

        Public ReadOnly Property Bands As ReadOnlyCollection(Of UltraGridBand)
        Public ReadOnly Property Override As UltraGridOverride
        Public ReadOnly Property ValueLists As New ValueListsCollection()
        ' Stored only: fixed columns (Header.Fixed) are frozen whatever its value.
        Public Property UseFixedHeaders As Boolean
    End Class

    Public Class UltraGridOverride
        Private ReadOnly grid As UltraGrid
        Private action As CellClickAction

        Friend Sub New(ByVal grid As UltraGrid)
            Me.grid = grid
        End Sub

        Public Property CellClickAction As CellClickAction
            Get
                Return action
            End Get
            Set(ByVal value As CellClickAction)
                action = value
                grid.Inner.EditMode = If(value = CellClickAction.CellSelect, DataGridViewEditMode.EditOnKeystrokeOrF2, DataGridViewEditMode.EditOnEnter)
            End Set
        End Property
    End Class

    Public Class ValueListsCollection
        Private ReadOnly lists As New Dictionary(Of String, ValueList)()

        Default Public ReadOnly Property Item(ByVal key As String) As ValueList
            Get
                Return lists(key)
            End Get
        End Property

        Public Function Exists(ByVal key As String) As Boolean
            Return lists.ContainsKey(key)
        End Function

        Public Function Add(ByVal key As String) As ValueList
            Dim list As New ValueList()
            lists.Add(key, list)
            Return list
        End Function
    End Class

    Public Class UltraGridBand
        Private ReadOnly grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            Me.grid = grid
            Columns = New ColumnsCollection(New List(Of UltraGridColumn)())
        End Sub

        Public Property Columns As ColumnsCollection
            Get
                Return _Columns
            End Get
            Friend Set(ByVal value As ColumnsCollection)
                _Columns = value
            End Set
        End Property
        Private _Columns As ColumnsCollection

        Public Property ColHeadersVisible As Boolean
            Get
                Return grid.Inner.ColumnHeadersVisible
            End Get
            Set(ByVal value As Boolean)
                grid.Inner.ColumnHeadersVisible = value
            End Set
        End Property
    End Class

    Public Class ColumnEnumerator
        Inherits ItemEnumerator(Of UltraGridColumn)

        Friend Sub New(ByVal columns As IEnumerable(Of UltraGridColumn))
            MyBase.New(columns)
        End Sub
    End Class

    Public Class ColumnsCollection
        Inherits ReadOnlyCollection(Of UltraGridColumn)

        Friend Sub New(ByVal columns As IList(Of UltraGridColumn))
            MyBase.New(columns)
        End Sub

        Public Shadows Function GetEnumerator() As ColumnEnumerator
            Return New ColumnEnumerator(Items)
        End Function
    End Class

    Public Class ColumnHeader
        Private ReadOnly column As DataGridViewColumn

        Friend Sub New(ByVal column As DataGridViewColumn)
            Me.column = column
        End Sub

        Public Property Caption As String
            Get
                Return column.HeaderText
            End Get
            Set(ByVal value As String)
                column.HeaderText = value
            End Set
        End Property

        ' A fixed column stays in view when the grid scrolls sideways.
        Public Property Fixed As Boolean
            Get
                Return column.Frozen
            End Get
            Set(ByVal value As Boolean)
                column.Frozen = value
            End Set
        End Property
    End Class

    Public Class UltraGridColumn
        Public Property Tag As Object

        Private ReadOnly grid As UltraGrid
        Private columnList As ValueList
        Private columnStyle As ColumnStyle
        Private buttonStyle As ButtonDisplayStyle

        Friend Sub New(ByVal grid As UltraGrid, ByVal index As Integer)
            Me.grid = grid
            Me.Index = index
            Header = New ColumnHeader(GridColumn)
        End Sub

        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Header As ColumnHeader

        Private ReadOnly Property GridColumn As DataGridViewColumn
            Get
                Return grid.Inner.Columns(Index)
            End Get
        End Property

        Public ReadOnly Property CellAppearance As Appearance
            Get
                Return New Appearance(GridColumn.DefaultCellStyle)
            End Get
        End Property

        Public Property Width As Integer
            Get
                Return GridColumn.Width
            End Get
            Set(ByVal value As Integer)
                GridColumn.Width = value
            End Set
        End Property

        ' Width that fits every cell's text, and the header's too when includeHeader is True.
        Public Function CalculateAutoResizeWidth(ByVal type As PerformAutoSizeType, ByVal includeHeader As Boolean) As Integer
            Dim fit As Integer = If(includeHeader, GridColumn.HeaderCell.PreferredSize.Width, GridColumn.MinimumWidth)
            For Each row As DataGridViewRow In grid.Inner.Rows
                fit = Math.Max(fit, row.Cells(Index).PreferredSize.Width)
            Next
            Return fit
        End Function

        Public Property ValueList As ValueList
            Get
                Return columnList
            End Get
            Set(ByVal value As ValueList)
                columnList = value
                UpdateEditors()
            End Set
        End Property

        Public Property Style As ColumnStyle
            Get
                Return columnStyle
            End Get
            Set(ByVal value As ColumnStyle)
                columnStyle = value
                UpdateEditors()
            End Set
        End Property

        ' OnCellActivate shows a list cell's drop-down button only on the active cell.
        Public Property ButtonDisplayStyle As ButtonDisplayStyle
            Get
                Return buttonStyle
            End Get
            Set(ByVal value As ButtonDisplayStyle)
                buttonStyle = value
                UpdateEditors()
            End Set
        End Property

        Private Sub UpdateEditors()
            For Each row As UltraGridRow In grid.Rows
                row.Cells(Index).UpdateEditor()
            Next
        End Sub
    End Class

End Namespace
