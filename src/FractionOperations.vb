' Builds fraction-arithmetic worksheets and draws a fraction as a shaded strip of cells.
' FractionOperations is an abstract exercise set that shows three answer options in a
' SmartPropertyGrid and runs fixed call sequences over its items for generating, updating,
' reopening and refreshing. Those sequences treat each item as a FractionExercise: answer settings
' are pushed in, and shared answer-line sizes are handed out. FractionRectangle turns a Fraction
' into one row of cells, one column per denominator unit, with as many cells shaded as the
' numerator. The caller must call Create first, then set a location, then Draw, because Create
' builds the child parts that positioning and drawing walk.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Fractions
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Numbers

''' <summary>
''' Subclasses supply CreateExercises. Every item in Items is cast straight to FractionExercise, or
''' to Items.Exercise in CreateStructure, so an item of any other type raises InvalidCastException
''' in these loops.
''' </summary>
Public MustInherit Class FractionOperations
  Inherits ExerciseSet

  ''' <summary>
  ''' Clone replaces this field on the target set with a cloned collection, so the two sets never
  ''' share one groups list.
  ''' </summary>
  Private _fractionGroups As New TCollection(Of FractionGroup)
  Private _commonDenominators As Boolean = True
  Private _answersInLowestTerms As Boolean = True
  Private _answersAsMixedNumber As Boolean = True

  ''' <summary>
  ''' Called before CreateStructure both on generate and after open, so it must fill Items before
  ''' the structure loops run over them.
  ''' </summary>
  Public MustOverride Sub CreateExercises()

  Public ReadOnly Property FractionGroups() As TCollection(Of FractionGroup)
    Get
      Return (_fractionGroups)
    End Get
  End Property

  <Browsable(True)> _
  <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})> _
  Public Property CommonDenominators() As Boolean
    Get
      Return (_commonDenominators)
    End Get
    Set(ByVal value As Boolean)
      _commonDenominators = value
    End Set
  End Property

  <Browsable(True)> _
  <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})> _
  Public Property AnswersInLowestTerms() As Boolean
    Get
      Return (_answersInLowestTerms)
    End Get
    Set(ByVal value As Boolean)
      _answersInLowestTerms = value
    End Set
  End Property

  <Browsable(True)> _
  <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs(New String() {"", ""})> _
  Public Property AnswersAsMixedNumber() As Boolean
    Get
      Return (_answersAsMixedNumber)
    End Get
    Set(ByVal value As Boolean)
      _answersAsMixedNumber = value
    End Set
  End Property

  Protected Sub New()

  End Sub

  ''' <summary>
  ''' Appends three checkbox rows under the enumerator returned by GetInitialProperties and returns
  ''' that same enumerator. Each row is bound to this object by property name as a string, so
  ''' renaming a property breaks its row without any compile error.
  ''' </summary>
  Public Overloads Function GetSecondaryProperties(
            ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid) _
            As VisualHint.SmartPropertyGrid.PropertyEnumerator

    If propGrid Is Nothing Then
      Throw New ArgumentNullException("propGrid")
    End If

    Dim propertyEnumerator As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
    Dim property0 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

    propertyEnumerator = GetInitialProperties(propGrid)

    ' The fourth and fifth arguments bind the row to Me.CommonDenominators by name; the string
    ' must match the property name exactly.
    property0 = propGrid.AppendProperty(propertyEnumerator, 2, "Common Denominators", Me, "CommonDenominators", "")
    property0.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    property0.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
    ' This option is tagged ExerciseSetGenerate, which builds new data, while the two answer
    ' options below are tagged ExerciseSetUpdate, which only recalculates solutions.
    property0.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    property0.Property.Comment = "Specifies whether denominators are common in each exercise."

    property0 = propGrid.AppendProperty(propertyEnumerator, 2, "Answers in Lowest Terms", Me, "AnswersInLowestTerms", "")
    property0.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    property0.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
    property0.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    property0.Property.Comment = "Specifies whether answers are in lowest terms."

    property0 = propGrid.AppendProperty(propertyEnumerator, 2, "Answers as Mixed Numbers", Me, "AnswersAsMixedNumber", "")
    property0.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
    property0.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
    property0.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    property0.Property.Comment = "Specifies whether answers are displayed as mixed numbers or improper fractions."

    Return (propertyEnumerator)
  End Function

  ''' <summary>
  ''' Order matters: new data first, then exercises built from it, then their layout structure, then
  ''' the base work. CreateStructure walks Items, so it would find nothing to lay out if run before
  ''' CreateExercises.
  ''' </summary>
  Public Overrides Sub ExerciseSetGenerate()
    GenerateNewData()
    CreateExercises()
    CreateStructure()
    MyBase.ExerciseSetGenerate()
  End Sub

  ''' <summary>
  ''' Only pushes the answer flags into the existing exercises and recalculates them; the exercises
  ''' and their data are kept.
  ''' </summary>
  Public Overrides Sub ExerciseSetUpdate()
    CalculateSolutions()
    MyBase.ExerciseSetUpdate()
  End Sub

  ''' <summary>
  ''' Rebuilds exercises and structure from the data already held, since GenerateNewData is not
  ''' called, and restyles them before the base setup receives the width.
  ''' </summary>
  Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
    CreateExercises()
    CreateStructure()
    RefreshStructure()
    MyBase.SetupAfterOpen(width)
  End Sub

  ''' <summary>
  ''' The base refresh runs first, so RefreshStructure styles and measures with the appearance as it
  ''' stands after that refresh.
  ''' </summary>
  Public Overrides Sub Refresh()
    MyBase.Refresh()
    RefreshStructure()
  End Sub

  ''' <summary>
  ''' Each exercise builds its own layout for the set's current Orientation.
  ''' </summary>
  Private Sub CreateStructure()

    For Each item As Items.Item In Me.Items
      Dim exercise As Items.Exercise = DirectCast(item, Items.Exercise)
      exercise.CreateStructure(Me.Orientation)
    Next item

  End Sub

  ''' <summary>
  ''' The flags are set before CalculateSolution on each exercise, so every solution reflects the
  ''' current lowest-terms and mixed-number settings.
  ''' </summary>
  Private Sub CalculateSolutions()

    For Each item As Items.Item In Me.Items
      Dim exercise As FractionExercise
      exercise = DirectCast(item, FractionExercise)
      exercise.AnswerInLowestTerms = Me.AnswersInLowestTerms
      exercise.AnswerAsMixedNumber = Me.AnswersAsMixedNumber
      exercise.CalculateSolution()
    Next item

  End Sub

  ''' <summary>
  ''' Works in two passes. All exercises get their fonts, colours and numbers first, then all are
  ''' measured. SetAnswerLines needs every exercise's measured size, so it must come last.
  ''' </summary>
  Private Sub RefreshStructure()

    Dim itemFont As System.Drawing.Font = MyBase.Appearance.MyFont
    ' The superscript font is 70% of the item font; for example, a 10 pt item font gives a 7 pt
    ' superscript.
    Dim sFloat As Single = CType(itemFont.Size * 0.7, Single)
    Dim superscriptFont As New Font(itemFont.FontFamily, sFloat, itemFont.Style)

    For Each item As Items.Item In Me.Items
      Dim fractionExercise As FractionExercise
      fractionExercise = DirectCast(item, FractionExercise)
      fractionExercise.RefreshStructureFormat(itemFont, superscriptFont, MyBase.Appearance.MyColor, MyBase.Appearance.MyKeyColor)
      fractionExercise.RefreshExerciseNumber(MyBase.Numbering.MyFont, MyBase.Numbering.MyColor)
    Next item
    For Each item As Items.Item In Me.Items
      Dim fractionExercise As FractionExercise
      fractionExercise = DirectCast(item, FractionExercise)
      fractionExercise.CalculateDimensions()
    Next item
    SetAnswerLines()

    ' The superscript font is disposed once all exercises are measured, so it is valid only during
    ' this call.
    superscriptFont.Dispose()

  End Sub

  ''' <summary>
  ''' Finds the widest answer label and the tallest solution across all exercises, then gives both
  ''' maxima to every exercise so answer lines line up. For example, label widths 40, 55 and 48 give
  ''' every exercise 55. Both maxima start at 0, so with no items nothing is assigned.
  ''' </summary>
  Private Sub SetAnswerLines()

    Dim longestAnswerLine As Integer
    Dim answerLabelWidth As Integer
    Dim solutionHeight As Integer
    Dim longestSolutionHeight As Integer
    For Each item As Items.Item In Me.Items
      Dim fractionExercise As FractionExercise
      fractionExercise = DirectCast(item, FractionExercise)
      answerLabelWidth = fractionExercise.AcquireAnswerLabelWidth()
      If answerLabelWidth > longestAnswerLine Then
        longestAnswerLine = answerLabelWidth
      End If
      solutionHeight = fractionExercise.AcquireSolutionHeight()
      If solutionHeight > longestSolutionHeight Then
        longestSolutionHeight = solutionHeight
      End If
    Next

    For Each item As Items.Item In Me.Items
      Dim fractionExercise As FractionExercise
      fractionExercise = DirectCast(item, FractionExercise)
      fractionExercise.AnswerLineWidth = longestAnswerLine
      fractionExercise.MaxSolutionHeight = longestSolutionHeight
      fractionExercise.SetAnswerLineOptions(MyBase.Appearance.AnswerLines)
    Next item

  End Sub

  ''' <summary>
  ''' The caller passes a fresh instance to fill. The fraction groups are cloned onto it first, then
  ''' the base Clone copies the rest, and the result is cast back. A null argument throws
  ''' ArgumentNullException.
  ''' </summary>
  Public Overloads Function Clone(ByVal clonedExerciseSet As FractionOperations) As FractionOperations

    If clonedExerciseSet Is Nothing Then
      Throw New ArgumentNullException("clonedExerciseSet")
    End If

    clonedExerciseSet._fractionGroups = DirectCast(Me.FractionGroups.Clone(), TCollection(Of FractionGroup))

    ' The value returned by the base clone replaces the argument; it must be a FractionOperations
    ' or the cast throws.
    clonedExerciseSet = CType(MyBase.Clone(clonedExerciseSet), FractionOperations)

    Return (clonedExerciseSet)

  End Function

End Class

''' <summary>
''' An area model of a fraction. It draws only its own bottom and right edges; each row adds its top
''' edge and shaded cells, and each column adds its left edge, so together they close the grid.
''' </summary>
Public Class FractionRectangle

  Implements ICloneable, IDisposable

  ''' <summary>
  ''' Clone replaces both child collections with deep copies, so a clone can be moved or recoloured
  ''' without affecting the original.
  ''' </summary>
  Private Rows As New TCollection(Of Row)

  Private Columns As New TCollection(Of Column)

  Public Property Width As Integer

  Public Property Height As Integer

  Public Property Left As Integer

  Public Property Top As Integer

  Public Property Color As System.Drawing.Color = System.Drawing.Color.White

  Public Property LineWidth As Integer = 1

  Public Property LineColor As System.Drawing.Color = System.Drawing.Color.Black

#Region "Construction"

  Public Sub New()

  End Sub

  ''' <summary>
  ''' Makes one column per denominator unit and a single row whose first numerator cells are shaded.
  ''' With cellSize 10 and 3/4, cells are 12 wide and 22 high, the strip is 48 by 22, and 3 of 4
  ''' cells are shaded. A numerator of the denominator or more shades all cells. A zero denominator
  ''' makes Row divide by zero. Left and Top are not set here; call SetLocationLeft and
  ''' SetLocationTop afterwards.
  ''' </summary>
  Public Sub Create(ByVal fraction As Fraction, _
                    ByVal asKey As Boolean, _
                    ByVal shadingColor As System.Drawing.Color, _
                    ByVal cellSize As Single)

    Dim denominator As Integer = fraction.Denominator
    Dim numerator As Integer = fraction.Numerator

    Dim columnCount As Integer = denominator
    Dim rowCount As Integer = 1

    ' CInt rounds to the nearest integer, so the sizes are whole pixels; with cellSize 10 this
    ' gives 12 and 22.
    Dim cellWidth As Integer = CInt(cellSize * 1.2)
    Dim cellHeight As Integer = CInt(cellSize * 2.2)

    Me.Width = cellWidth * columnCount
    Me.Height = cellHeight * rowCount

    Dim columnWidth As Integer = cellWidth
    Dim columnHeight As Integer = Me.Height

    Me.Columns.Clear()
    For i As Integer = 0 To columnCount - 1
      Dim column As New Column(columnWidth, columnHeight)
      Me.Columns.Add(column)
    Next i

    Dim rowWidth As Integer = Me.Width
    Dim rowHeight As Integer = cellHeight

    Me.Rows.Clear()
    For i As Integer = 0 To rowCount - 1
      Dim row As New Row(rowWidth, rowHeight, denominator, numerator, asKey, shadingColor)
      Me.Rows.Add(row)
    Next i

  End Sub

#End Region

  ''' <summary>
  ''' Every row starts at the same left edge. Columns are placed side by side, each starting where
  ''' the previous one ends.
  ''' </summary>
  Public Sub SetLocationLeft(ByVal left As Integer)

    Me.Left = left

    For Each row As Row In Me.Rows
      row.SetLocationLeft(left)
    Next row

    Dim nextColumnLeft As Integer = left
    For Each column As Column In Me.Columns
      column.SetLocationLeft(nextColumnLeft)
      nextColumnLeft += column.Width
    Next column

  End Sub

  ''' <summary>
  ''' Rows are stacked downward by their heights, while every column starts at the rectangle's top.
  ''' </summary>
  Public Sub SetLocationTop(ByVal top As Integer)

    Me.Top = top

    Dim nextRowTop As Integer = top
    For Each row As Row In Me.Rows
      row.SetLocationTop(nextRowTop)
      nextRowTop += row.Height
    Next row

    For Each column As Column In Me.Columns
      column.SetLocationTop(top)
    Next column

  End Sub

  ''' <summary>
  ''' Shifts the whole rectangle and every child by the same amount without recomputing the layout;
  ''' this also holds for AdjustLocationTop.
  ''' </summary>
  Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

    Me.Left += leftAdjustment

    For Each row As Row In Me.Rows
      row.AdjustLocationLeft(leftAdjustment)
    Next row

    For Each column As Column In Me.Columns
      column.AdjustLocationLeft(leftAdjustment)
    Next column

  End Sub

  Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

    Me.Top += topAdjustment

    For Each row As Row In Me.Rows
      row.AdjustLocationTop(topAdjustment)
    Next row

    For Each column As Column In Me.Columns
      column.AdjustLocationTop(topAdjustment)
    Next column

  End Sub

  ''' <summary>
  ''' Gives every cell the key colour, whether or not it is shaded or marked as a key.
  ''' </summary>
  Public Sub SetKeyColor(ByVal keyColor As System.Drawing.Color)

    For Each row As Row In Me.Rows
      row.SetKeyColor(keyColor)
    Next

  End Sub

  ''' <summary>
  ''' Model coordinates become device coordinates as coordinate times zoom minus offset, so the
  ''' offsets are in zoomed units. For example, Left 100 at zoom 1.5 with leftOffset 20 gives x 130.
  ''' The pen width is scaled by zoom too.
  ''' </summary>
  Public Sub Draw(ByVal myGraphics As System.Drawing.Graphics, _
                  ByVal leftOffset As Integer, _
                  ByVal topOffset As Integer, _
                  ByVal zoom As Single, _
                  ByVal drawKey As Boolean, _
                  ByVal toPrinter As Boolean)

    Dim penWidth As Single = Me.LineWidth * zoom
    Dim pen As New Pen(Me.LineColor, penWidth)

    Dim x1 As Single = (CSng(Me.Left) * zoom) - leftOffset
    Dim x2 As Single = (CSng(Me.Left + Me.Width) * zoom) - leftOffset
    ' Both y values are the bottom edge, so this line is the horizontal bottom border.
    Dim y1 As Single = (CSng(Me.Top + Me.Height) * zoom) - topOffset
    Dim y2 As Single = (CSng(Me.Top + Me.Height) * zoom) - topOffset
    myGraphics.DrawLine(pen, x1, y1, x2, y2)

    ' Both x values are the right edge, so this line is the vertical right border.
    x1 = (CSng(Me.Left + Me.Width) * zoom) - leftOffset
    x2 = (CSng(Me.Left + Me.Width) * zoom) - leftOffset
    y1 = (CSng(Me.Top) * zoom) - topOffset
    y2 = (CSng(Me.Top + Me.Height) * zoom) - topOffset
    myGraphics.DrawLine(pen, x1, y1, x2, y2)
    pen.Dispose()

    For Each row As Row In Me.Rows
      row.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)
    Next

    ' Columns are drawn after the rows, so the dividing lines lie over the shaded cells.
    For Each column As Column In Me.Columns
      column.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)
    Next

  End Sub

#Region "ICloneable"

  ''' <summary>
  ''' MemberwiseClone copies the sizes, position and colours. Rows and columns are then cloned one
  ''' by one into new collections, so the clone owns its own children.
  ''' </summary>
  Public Function Clone() As Object Implements ICloneable.Clone

    Dim clonedSelf As FractionRectangle = CType(Me.MemberwiseClone(), FractionRectangle)

    Dim clonedRows As New TCollection(Of Row)
    For Each row As Row In Me.Rows
      clonedRows.Add(CType(row.Clone(), Row))
    Next row
    clonedSelf.Rows = clonedRows

    Dim clonedColumns As New TCollection(Of Column)
    For Each column As Column In Me.Columns
      clonedColumns.Add(CType(column.Clone(), Column))
    Next
    clonedSelf.Columns = clonedColumns

    Return (clonedSelf)

  End Function

#End Region

#Region "IDisposable"

  Private disposedValue As Boolean

  ''' <summary>
  ''' Disposes both child collections only once, on an explicit Dispose. The flag is set after the
  ''' first call, so later calls do nothing.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        ' Release your managed resources here...
        If Me.Rows IsNot Nothing Then
          Me.Rows.Dispose()
        End If
        If Me.Columns IsNot Nothing Then
          Me.Columns.Dispose()
        End If
      End If

    End If

    Me.disposedValue = True

  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

#Region "Column"

  ''' <summary>
  ''' A vertical dividing line as tall as the rectangle, drawn at its left edge.
  ''' </summary>
  Private Class Column

    Implements ICloneable, IDisposable

    Public Property Width As Integer

    Public Property Height As Integer

    Public Property Left As Integer

    Public Property Top As Integer

    Public Property LineWidth As Integer = 1

    Public Property LineColor As System.Drawing.Color = System.Drawing.Color.Black

#Region "Construction"

    Public Sub New(ByVal width As Integer, ByVal height As Integer)
      Me.Width = width
      Me.Height = height
    End Sub

#End Region

    Public Sub SetLocationLeft(ByVal left As Integer)
      Me.Left = left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
      Me.Top = top
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
      Me.Left += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
      Me.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' Draws from Top to Top plus Height at the column's Left, scaled and offset as in
    ''' FractionRectangle.Draw.
    ''' </summary>
    Public Sub Draw(ByVal myGraphics As System.Drawing.Graphics, _
                    ByVal leftOffset As Integer, _
                    ByVal topOffset As Integer, _
                    ByVal zoom As Single, _
                    ByVal drawKey As Boolean, _
                    ByVal toPrinter As Boolean)

      Dim penWidth As Single = Me.LineWidth * zoom
      Dim pen As New Pen(Me.LineColor, penWidth)

      Dim x1 As Single = (CSng(Me.Left) * zoom) - leftOffset
      Dim x2 As Single = (CSng(Me.Left) * zoom) - leftOffset
      Dim y1 As Single = (CSng(Me.Top) * zoom) - topOffset
      Dim y2 As Single = (CSng(Me.Top + Me.Height) * zoom) - topOffset

      myGraphics.DrawLine(pen, x1, y1, x2, y2)
      pen.Dispose()

    End Sub

#Region "ICloneable"

    ''' <summary>
    ''' Every field is a value type, so a memberwise copy is a full independent copy.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

      Dim clonedSelf As Column = CType(Me.MemberwiseClone(), Column)

      Return (clonedSelf)

    End Function

#End Region

#Region "IDisposable"

    Private disposedValue As Boolean

    ''' <summary>
    ''' Holds nothing to release; the pattern only records that it was disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then

        End If

      End If

      Me.disposedValue = True

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region

  End Class

#End Region

#Region "Row"

  ''' <summary>
  ''' A horizontal strip of cells. It draws its top edge and then only its shaded cells.
  ''' </summary>
  Private Class Row

    Implements ICloneable, IDisposable

    Public Property Width As Integer

    Public Property Height As Integer

    Public Property Left As Integer

    Public Property Top As Integer

    Public Property Cells As New TCollection(Of Cell)

    Public Property LineWidth As Integer = 1

    Public Property LineColor As System.Drawing.Color = System.Drawing.Color.Black

#Region "Construction"

    ''' <summary>
    ''' Cell width is the row width divided by the cell count with integer division; 48 over 4 gives
    ''' 12, and any remainder is dropped. Shading fills from the left: the first numberOfShadedCells
    ''' cells are shaded and take the asKey flag. A count of zero throws DivideByZeroException.
    ''' </summary>
    Public Sub New(ByVal width As Integer, _
           ByVal height As Integer, _
           ByVal numberOfCells As Integer, _
           ByVal numberOfShadedCells As Integer, _
           ByVal asKey As Boolean, _
           ByVal shadingColor As System.Drawing.Color)

      Me.Width = width
      Me.Height = height

      Dim cellWidth As Integer = Me.Width \ numberOfCells
      Dim cellHeight As Integer = Me.Height

      Me.Cells.Clear()
      Dim numberOfShadedCellsAdded As Integer
      For i As Integer = 0 To numberOfCells - 1
        Dim cell As New Cell(cellWidth, cellHeight, shadingColor)
        ' The counter stops shading once numberOfShadedCells is reached; zero or a negative count
        ' leaves every cell unshaded.
        If numberOfShadedCellsAdded < numberOfShadedCells Then
          cell.Shaded = True
          cell.IsKey = asKey
          numberOfShadedCellsAdded += 1
        End If
        Me.Cells.Add(cell)
      Next i

    End Sub

#End Region

    ''' <summary>
    ''' Cells are laid left to right, each starting where the previous one ends.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal left As Integer)

      Me.Left = left

      Dim nextCellLeft As Integer = left
      For Each cell As Cell In Me.Cells
        cell.SetLocationLeft(nextCellLeft)
        nextCellLeft += cell.Width
      Next cell

    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)

      Me.Top = top

      For Each cell As Cell In Me.Cells
        cell.SetLocationTop(top)
      Next

    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

      Me.Left += leftAdjustment

      For Each cell As Cell In Me.Cells
        cell.AdjustLocationLeft(leftAdjustment)
      Next

    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)

      Me.Top += topAdjustment

      For Each cell As Cell In Me.Cells
        cell.AdjustLocationTop(topAdjustment)
      Next

    End Sub

    ''' <summary>
    ''' Replaces the shading colour of every cell, not only the key cells.
    ''' </summary>
    Public Sub SetKeyColor(ByVal keyColor As System.Drawing.Color)

      For Each cell As Cell In Me.Cells
        cell.ShadingColor = keyColor
      Next

    End Sub

    Public Sub Draw(ByVal myGraphics As System.Drawing.Graphics, _
                    ByVal leftOffset As Integer, _
                    ByVal topOffset As Integer, _
                    ByVal zoom As Single, _
                    ByVal drawKey As Boolean, _
                    ByVal toPrinter As Boolean)

      Dim penWidth As Single = Me.LineWidth * zoom
      Dim pen As New Pen(Me.LineColor, penWidth)

      Dim x1 As Single = (CSng(Me.Left) * zoom) - leftOffset
      Dim x2 As Single = (CSng(Me.Left + Me.Width) * zoom) - leftOffset
      Dim y1 As Single = (CSng(Me.Top) * zoom) - topOffset
      Dim y2 As Single = (CSng(Me.Top) * zoom) - topOffset

      myGraphics.DrawLine(pen, x1, y1, x2, y2)
      pen.Dispose()

      ' Unshaded cells are skipped, so the background shows through them.
      For Each cell As Cell In Me.Cells

        If cell.Shaded Then

          cell.Draw(myGraphics, leftOffset, topOffset, zoom, drawKey, toPrinter)

        End If

      Next

    End Sub

#Region "ICloneable"

    ''' <summary>
    ''' Copies the row, then clones each cell into a new collection so the two rows do not share
    ''' cells.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

      Dim clonedSelf As Row = CType(Me.MemberwiseClone(), Row)

      Dim clonedCells As New TCollection(Of Cell)
      For Each cell As Cell In Me.Cells
        clonedCells.Add(CType(cell.Clone(), Cell))
      Next cell
      clonedSelf.Cells = clonedCells

      Return (clonedSelf)

    End Function

#End Region

#Region "IDisposable"

    Private disposedValue As Boolean

    ''' <summary>
    ''' Disposes the backing field of the Cells property, if it is set, on an explicit Dispose only.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          ' Release your managed resources here...
          If _Cells IsNot Nothing Then
            _Cells.Dispose()
          End If
        End If

      End If

      Me.disposedValue = True

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region

  End Class

#End Region

  ''' <summary>
  ''' A collection of rows that clones each row into a new collection and disposes its rows when it
  ''' is disposed.
  ''' </summary>
  Private Class RowCollection
    Inherits ObjectModel.Collection(Of Row)
    Implements ICloneable, IDisposable

    Public Sub New()
      MyBase.New()
    End Sub

#Region "ICloneable"

    ''' <summary>
    ''' Builds a new collection and adds a clone of each row in order, so the copy shares no Row
    ''' objects with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
      Dim clonedCollection As New RowCollection
      For iItem As Integer = 0 To Me.Count - 1
        Dim item As Row = Me.Items(iItem)
        clonedCollection.Add(CType(item.Clone(), Row))
      Next iItem
      Return clonedCollection
    End Function

#End Region

#Region "IDisposable"

    Private disposedValue As Boolean

    ''' <summary>
    ''' Disposes each non-null row, then clears the collection, so it is empty once disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          ' Release your managed resources here...
          For Each item As Row In Me
            If item IsNot Nothing Then
              item.Dispose()
            End If
          Next
          Me.Clear()
        End If

      End If

      Me.disposedValue = True

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region

  End Class

#Region "Cell"

  ''' <summary>
  ''' A filled rectangle. Only shaded cells are drawn, and key cells are drawn only when the caller
  ''' asks for the key.
  ''' </summary>
  Private Class Cell

    Implements ICloneable, IDisposable

    Public Property Width As Integer

    Public Property Height As Integer

    Public Property Left As Integer

    Public Property Top As Integer

    ''' <summary>
    ''' The constructor always overwrites this default with the colour it is given.
    ''' </summary>
    Public Property ShadingColor As System.Drawing.Color = System.Drawing.Color.Red

    Public Property Shaded As Boolean

    Public Property IsKey As Boolean

#Region "Construction"

    Public Sub New(ByVal width As Integer, ByVal height As Integer, ByVal shadingColor As System.Drawing.Color)
      Me.Width = width
      Me.Height = height
      Me.ShadingColor = shadingColor
    End Sub

#End Region

    Public Sub SetLocationLeft(ByVal left As Integer)
      Me.Left = left
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
      Me.Top = top
    End Sub

    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
      Me.Left += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
      Me.Top += topAdjustment
    End Sub

    Public Sub Draw(ByVal myGraphics As System.Drawing.Graphics, _
                    ByVal leftOffset As Integer, _
                    ByVal topOffset As Integer, _
                    ByVal zoom As Single, _
                    ByVal drawKey As Boolean, _
                    ByVal toPrinter As Boolean)

      ' Key cells are hidden when drawKey is False, which leaves those cells blank in a drawing
      ' without answers.
      If Not drawKey AndAlso Me.IsKey Then
        Exit Sub
      End If

      Dim brush As New SolidBrush(Me.ShadingColor)

      ' The position is scaled and offset like the lines, and the size is scaled by zoom, so fills
      ' line up with the grid lines at any zoom.
      Dim x As Single = (CSng(Me.Left) * zoom) - leftOffset
      Dim y As Single = (CSng(Me.Top) * zoom) - topOffset
      Dim cellWidth As Single = CSng(Me.Width) * zoom
      Dim cellHeight As Single = CSng(Me.Height) * zoom

      myGraphics.FillRectangle(brush, x, y, cellWidth, cellHeight)
      brush.Dispose()

    End Sub

#Region "ICloneable"

    ''' <summary>
    ''' Every field is a value type, so a memberwise copy is independent of the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

      Dim clonedSelf As Cell = CType(Me.MemberwiseClone(), Cell)

      Return (clonedSelf)

    End Function

#End Region

#Region "IDisposable"

    Private disposedValue As Boolean

    ''' <summary>
    ''' Holds nothing to release; only the disposed flag changes.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then

        End If

      End If

      Me.disposedValue = True

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

#End Region

  End Class

#End Region

End Class
