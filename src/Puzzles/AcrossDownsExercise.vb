' Turns one across-downs value set into an exercise that can be drawn: CreateStructure builds a 7
' by 7 table from the set's items, and formatting, key color, layout and drawing calls are
' forwarded to that table. The table sits to the right of the exercise number, shifted by
' ExerciseNumberingAreaWidth, so the outer width and the table's left edge include that area.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Puzzles
Public Class AcrossDownsExercise
	Inherits Exercise

	Private _table As New AcrossDownsTable

	Private _valueSet As New AcrossDownsValueSet

	''' <summary>
	''' Keeps the given set; CreateStructure reads its items later, one per cell.
	''' </summary>
	Public Sub New(ByVal valueSet As AcrossDownsValueSet)
		_valueSet = valueSet
	End Sub

	Public Overrides Sub CreateStructure()
		_table.Build(7, 7)
		_table.ApplyItems(_valueSet.Items)
	End Sub

	Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
		_table.Refresh(font, color, keyColor, cellSize)
	End Sub

	Public Overrides Sub CalculateDimensions()
		InnerHeight = _table.Height
		InnerWidth = _table.Width
		' The outer width adds the numbering area to the left of the table. The height is the
		' table's alone.
		OuterWidth = _table.Width + ExerciseNumberingAreaWidth
	End Sub

	Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)
		_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
	End Sub

	Public Overrides Sub SetLocationTop(ByVal top As Integer)
		MyBase.SetLocationTop(top)
		' Reads Me.Top after the base has set it, so the number and the table share one top edge.
		_table.SetLocationTop(Me.Top)
	End Sub

	Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
		_table.RefreshKeyColor(keyColor)
	End Sub

	Public Overrides Function Edit() As Boolean
		Utilities.ShowNoEditorMessage()
		Return False
	End Function

	Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
		MyBase.AdjustLocationLeft(leftAdjustment)
		_table.AdjustLocationLeft(leftAdjustment)
	End Sub

	Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
		MyBase.AdjustLocationTop(topAdjustment)
		_table.AdjustLocationTop(topAdjustment)
	End Sub

    ''' <summary>
    ''' The value set, table and exercise number are cloned, so moving or redrawing the copy leaves
    ''' the original as it was.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newExercise As AcrossDownsExercise = Me.MemberwiseClone

        newExercise._valueSet = _valueSet.Clone

        newExercise._table = _table.Clone

        newExercise.ExerciseNumber = ExerciseNumber.Clone

        Return newExercise
    End Function

    ''' <summary>
    ''' Both parts get the same offsets, because their own positions already include the
    ''' numbering-area shift.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
		Return Nothing
	End Function

End Class
End Namespace
