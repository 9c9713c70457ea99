Imports System.Xml
Imports System.Drawing
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Components

Namespace Puzzles
''' <summary>
''' One puzzle: a table drawn from one value set, plus its exercise number.
''' </summary>
Public Class SudokuExercise
    Inherits Exercise

    Private _table As SudokuTable = New SudokuTable()
    Private _valueSet As SudokuValueSet = New SudokuValueSet()

    ''' <summary>
    ''' Keeps the given instance; CreateStructure reads its GameData.
    ''' </summary>
    Friend Sub New(valueSet As SudokuValueSet)
        _valueSet = valueSet

    End Sub

    'steps on creating structure
    'Build table in all cases
    'Apply the value set's items to the cells in the table

    Public Overrides Sub CreateStructure()
        ' The table must be built before items can be placed into its cells.
        _table.Build()
        _table.ApplyItems(_valueSet.GameData)
    End Sub


    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, cellSize As Integer)
        'if formatting has changed, refresh it
        'Refresh table - handles exercise structure formatting
        _table.Refresh(font, color, keyColor, cellSize)
    End Sub

    ''' <summary>
    ''' Height comes only from the table. The outer width adds the numbering area to the left of the
    ''' grid.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        'dimension variables
        InnerHeight = _table.Height
        InnerWidth = _table.Width
        OuterWidth = _table.Width + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)

        'set location left of base and the exercise parts
        MyBase.SetLocationLeft(left, columnWidth)

        'set location of table parts
        _table.SetLocationLeft(left + ExerciseNumberingAreaWidth)

    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)

        MyBase.SetLocationTop(top)

        'set location of table parts
        _table.SetLocationTop(Me.Top)

    End Sub


    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        'each exercise needs to define this according to it's data
        'call the table's property

        _table.RefreshKeyColor(keyColor)
    End Sub

    ''' <summary>
    ''' There is no editor for a Sudoku, so this always reports no change.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()

        Return False
    End Function

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        'adjust table
        _table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        'adjust table
        _table.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' The value set, table and number label are copied too, so a clone does not share drawing or
    ''' puzzle data with this exercise.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'clone objects

        Dim se As SudokuExercise = CType(MemberwiseClone(), SudokuExercise)
        se._valueSet = CType(_valueSet.Clone(), SudokuValueSet)

        'clone exercise number and table
        se._table = CType(_table.Clone(), SudokuTable)
        se.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

        Return se
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub

    ''' <summary>
    ''' Puzzle data is saved through the set's ValueSets in Sudoku.WriteElement.
    ''' </summary>
    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        'method handled in table and exercise set
        Return Nothing
    End Function

End Class


End Namespace
