' Stand-in for the DevComponents SuperGrid, which no package registry serves. Only the members that
' the program calls, written from its callers. The grid is a DataGridView; its PrimaryGrid holds the
' columns and rows that the program adds and reads.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace DevComponents.DotNetBar.SuperGrid.Style

  Public Enum Alignment
    NotSet
    MiddleCenter
  End Enum

  Public Enum Tbool
    NotSet
    [True]
    [False]
  End Enum

  Public Enum ImageHighlightMode
    NotSet
    Custom
  End Enum

  Public Enum CellHighlightMode
    Full
    None
  End Enum

  ''' <summary>The background of a cell; Color1 fills it when set.</summary>
  Public Class Background
    Private _color1 As Color = Color.Empty
    Friend Changed As Action

    Public Property Color1 As Color
      Get
        Return _color1
      End Get
      Set(value As Color)
        _color1 = value
        If Changed IsNot Nothing Then Changed()
      End Set
    End Property
  End Class

  ''' <summary>How a cell, header or title is drawn.</summary>
  Public Class CellVisualStyle
    Public Property Alignment As Alignment
    Public ReadOnly Property Background As New Background
    Public Property Font As Font
    Public Property ImageHighlightMode As ImageHighlightMode
  End Class

  ''' <summary>The styles of a grid part; Default is the one used.</summary>
  Public Class VisualStyles
    Public ReadOnly Property [Default] As New CellVisualStyle
  End Class

  ''' <summary>The default styles of the cells, column headers and titles of a grid.</summary>
  Public Class DefaultVisualStyles
    Public ReadOnly Property CellStyles As New VisualStyles
    Public ReadOnly Property ColumnHeaderStyles As New VisualStyles
    Public ReadOnly Property TitleStyles As New VisualStyles
  End Class

End Namespace

Namespace DevComponents.DotNetBar.SuperGrid

  Public Enum WhitespaceClickBehavior
    ClearSelection
    None
  End Enum

  Public Enum SelectionGranularity
    Cell
    Row
  End Enum

  Public Enum ColumnAutoSizeMode
    NotSet
    Fill
  End Enum

  Public Enum RelativeSelection
    None
    FirstRow
    ColumnLast
  End Enum

  ''' <summary>Editor type of a column whose cells show text only.</summary>
  Public Class GridLabelXEditControl
    Inherits DevComponents.DotNetBar.LabelX
  End Class

  ''' <summary>Editor type of a column whose cells are check boxes.</summary>
  Public Class GridCheckBoxXEditControl
    Inherits DevComponents.DotNetBar.Controls.CheckBoxX
  End Class

  Public Class GridEventArgs
    Inherits EventArgs
  End Class

  ''' <summary>Colors of filter expressions; stored only.</summary>
  Public Class FilterColors
    Public Property SysFunction As Color
  End Class

  ''' <summary>
  ''' A grid of rows. Rows are selected whole when PrimaryGrid.SelectionGranularity is Row, and
  ''' SelectionChanged is raised when the selection changes.
  ''' </summary>
  Public Class SuperGridControl
    Inherits DataGridView

    Public Shadows Event SelectionChanged As EventHandler(Of GridEventArgs)

    Public Sub New()
      Me.PrimaryGrid = New GridPanel(Me)
      Me.AllowUserToAddRows = False
      Me.AllowUserToDeleteRows = False
      Me.AllowUserToResizeRows = False
      Me.RowHeadersVisible = False
      Me.BackgroundColor = Color.White
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property DefaultVisualStyles As New Style.DefaultVisualStyles
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property FilterExprColors As New FilterColors
    ''' <summary>Stored only; no licence is checked.</summary>
    Public Property LicenseKey As String
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property PrimaryGrid As GridPanel

    Protected Overrides Sub OnCreateControl()
      If DefaultVisualStyles.ColumnHeaderStyles.Default.Font IsNot Nothing Then Me.ColumnHeadersDefaultCellStyle.Font = DefaultVisualStyles.ColumnHeaderStyles.Default.Font
      If DefaultVisualStyles.CellStyles.Default.Font IsNot Nothing Then Me.DefaultCellStyle.Font = DefaultVisualStyles.CellStyles.Default.Font
      MyBase.OnCreateControl()
    End Sub

    Protected Overrides Sub OnSelectionChanged(e As EventArgs)
      MyBase.OnSelectionChanged(e)
      RaiseEvent SelectionChanged(Me, New GridEventArgs())
    End Sub

    ''' <summary>Commits a check box click at once, so the row's cell reads the new value.</summary>
    Protected Overrides Sub OnCurrentCellDirtyStateChanged(e As EventArgs)
      MyBase.OnCurrentCellDirtyStateChanged(e)
      If Me.IsCurrentCellDirty AndAlso TypeOf Me.CurrentCell Is DataGridViewCheckBoxCell Then Me.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    ''' <summary>Draws each cell with its column's alignment and its own background color.</summary>
    Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
      MyBase.OnCellFormatting(e)
      If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
      Dim column As GridColumn = TryCast(Me.Columns(e.ColumnIndex), GridColumn)
      If column IsNot Nothing AndAlso column.CellStyles.Default.Alignment = Style.Alignment.MiddleCenter Then e.CellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
      Dim row As GridRow = PrimaryGrid.Rows.FindByView(Me.Rows(e.RowIndex))
      If row Is Nothing Then Return
      Dim back As Color = row.Cells(e.ColumnIndex).CellStyles.Default.Background.Color1
      If Not back.IsEmpty Then
        e.CellStyle.BackColor = back
        e.CellStyle.SelectionBackColor = back
      End If
    End Sub

  End Class

  ''' <summary>The columns, rows and selection settings of a grid.</summary>
  Public Class GridPanel

    Private ReadOnly _grid As SuperGridControl
    Private _selectionGranularity As SelectionGranularity

    Friend Sub New(grid As SuperGridControl)
      _grid = grid
      Me.Columns = New GridColumnCollection(grid)
      Me.Rows = New GridRowCollection(grid)
      Me.SelectionGranularity = SelectionGranularity.Cell
    End Sub

    Public ReadOnly Property Columns As GridColumnCollection
    Public ReadOnly Property Rows As GridRowCollection
    Public Property InitialSelection As RelativeSelection
    Public Property ShowRowDirtyMarker As Boolean
    Public Property WhitespaceClickBehavior As WhitespaceClickBehavior

    Public Property SelectionGranularity As SelectionGranularity
      Get
        Return _selectionGranularity
      End Get
      Set(value As SelectionGranularity)
        _selectionGranularity = value
        _grid.SelectionMode = If(value = SelectionGranularity.Row, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
      End Set
    End Property

    ''' <summary>A new row with one empty cell per column, not yet in the grid.</summary>
    Public Function NewRow() As GridRow
      Return New GridRow(_grid, _grid.Columns.Count)
    End Function

    ''' <summary>The selected rows, top to bottom.</summary>
    Public Function GetSelectedRows() As SelectedElementCollection
      Dim result As New SelectedElementCollection()
      For Each row As GridRow In Me.Rows
        If row.IsSelected Then result.Add(row)
      Next
      Return result
    End Function

  End Class

  Public Class SelectedElementCollection
    Inherits Collection(Of GridRow)
  End Class

  Public Class GridColumnCollection
    Inherits Collection(Of GridColumn)

    Private ReadOnly _grid As SuperGridControl

    Friend Sub New(grid As SuperGridControl)
      _grid = grid
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
      MyBase.InsertItem(index, item)
      _grid.Columns.Insert(index, item)
    End Sub

  End Class

  ''' <summary>
  ''' A column of the grid. Its EditorType makes its cells check boxes (GridCheckBoxXEditControl) or
  ''' read-only text (GridLabelXEditControl).
  ''' </summary>
  Public Class GridColumn
    Inherits DataGridViewColumn

    Private _editorType As Type

    Public Sub New()
      MyBase.New(New DataGridViewTextBoxCell())
      Me.SortMode = DataGridViewColumnSortMode.NotSortable
    End Sub

    Public Property AllowSelection As Boolean = True
    Public Property CellHighlightMode As Style.CellHighlightMode
    Public ReadOnly Property CellStyles As New Style.VisualStyles
    Public Property EnableFiltering As Style.Tbool

    Public Property AllowEdit As Boolean
      Get
        Return Not Me.ReadOnly
      End Get
      Set(value As Boolean)
        Me.ReadOnly = Not value
      End Set
    End Property

    Public Shadows Property AutoSizeMode As ColumnAutoSizeMode
      Get
        Return If(MyBase.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, ColumnAutoSizeMode.Fill, ColumnAutoSizeMode.NotSet)
      End Get
      Set(value As ColumnAutoSizeMode)
        MyBase.AutoSizeMode = If(value = ColumnAutoSizeMode.Fill, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.NotSet)
      End Set
    End Property

    Public Property EditorType As Type
      Get
        Return _editorType
      End Get
      Set(value As Type)
        _editorType = value
        If value Is GetType(GridCheckBoxXEditControl) Then
          Me.CellTemplate = New DataGridViewCheckBoxCell()
          Me.ReadOnly = False
        Else
          Me.CellTemplate = New DataGridViewTextBoxCell()
          Me.ReadOnly = (value Is GetType(GridLabelXEditControl))
        End If
      End Set
    End Property

    Public Property ToolTip As String
      Get
        Return Me.ToolTipText
      End Get
      Set(value As String)
        Me.ToolTipText = value
      End Set
    End Property

    Public Overrides Function Clone() As Object
      Dim copy As GridColumn = DirectCast(MyBase.Clone(), GridColumn)
      copy._editorType = _editorType
      Return copy
    End Function

  End Class

  ''' <summary>The rows of a grid; adding a row shows it in the grid.</summary>
  Public Class GridRowCollection
    Inherits Collection(Of GridRow)

    Private ReadOnly _grid As SuperGridControl

    Friend Sub New(grid As SuperGridControl)
      _grid = grid
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As GridRow)
      MyBase.InsertItem(index, item)
      _grid.Rows.Insert(index, 1)
      item.Attach(_grid.Rows(index))
    End Sub

    Friend Function FindByView(view As DataGridViewRow) As GridRow
      For Each row As GridRow In Me
        If row.View Is view Then Return row
      Next
      Return Nothing
    End Function

  End Class

  ''' <summary>A row of the grid; its cells keep their values until the row is added.</summary>
  Public Class GridRow

    Private ReadOnly _grid As SuperGridControl
    Private ReadOnly _cells As New List(Of GridCell)
    Private _view As DataGridViewRow

    Friend Sub New(grid As SuperGridControl, columnCount As Integer)
      _grid = grid
      For i As Integer = 0 To columnCount - 1
        _cells.Add(New GridCell(Me, i))
      Next
    End Sub

    Friend ReadOnly Property Grid As SuperGridControl
      Get
        Return _grid
      End Get
    End Property

    Friend ReadOnly Property View As DataGridViewRow
      Get
        Return _view
      End Get
    End Property

    Public ReadOnly Property Cells(index As Integer) As GridCell
      Get
        Return _cells(index)
      End Get
    End Property

    Public ReadOnly Property Cells(columnName As String) As GridCell
      Get
        Return _cells(_grid.Columns(columnName).Index)
      End Get
    End Property

    Public Property IsSelected As Boolean
      Get
        Return _view IsNot Nothing AndAlso _view.Selected
      End Get
      Set(value As Boolean)
        If _view Is Nothing Then Return
        If value AndAlso _grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect AndAlso _grid.Columns.Count > 0 Then
          _grid.CurrentCell = _view.Cells(0)
        End If
        _view.Selected = value
      End Set
    End Property

    Friend Sub Attach(view As DataGridViewRow)
      _view = view
      For Each cell As GridCell In _cells
        cell.Attach()
      Next
    End Sub

  End Class

  ''' <summary>A cell of a row: its value and its own style.</summary>
  Public Class GridCell

    Private ReadOnly _row As GridRow
    Private ReadOnly _index As Integer
    Private _value As Object

    Friend Sub New(row As GridRow, index As Integer)
      _row = row
      _index = index
      WatchBackground()
    End Sub

    Public ReadOnly Property CellStyles As New Style.VisualStyles

    Private Sub WatchBackground()
      Me.CellStyles.Default.Background.Changed = Sub()
                                                   If _row.View IsNot Nothing Then _row.Grid.InvalidateCell(_index, _row.View.Index)
                                                 End Sub
    End Sub

    Public Property Value As Object
      Get
        If _row.View IsNot Nothing Then Return _row.View.Cells(_index).Value
        Return _value
      End Get
      Set(value As Object)
        _value = value
        If _row.View IsNot Nothing Then _row.View.Cells(_index).Value = value
      End Set
    End Property

    Friend Sub Attach()
      _row.View.Cells(_index).Value = _value
    End Sub

  End Class

End Namespace
