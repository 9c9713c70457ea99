' Lays out a coordinate-grid exercise: a grid is drawn above a table of coordinate values, and
' both come from one value set passed to the constructor. CreateStructure builds only the grid.
' RefreshStructureFormat then formats the grid and the table, and the table takes the grid's
' current width. The placement overrides pass each position to both parts, which keeps them
' sharing a left edge and puts the table 20 units below the grid. Draw paints the number label,
' then the grid, then the table.
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Properties.Common

Namespace Coordinates
Public Class RectangularCoordinatesExercise
    Inherits Items.Exercise

	Private m_coordinatesGrid As RectangularCoordinatesGrid = New RectangularCoordinatesGrid()
	Private m_coordinatesTable As RectangularCoordinatesTable = New RectangularCoordinatesTable()
	''' <summary>
	''' The constructor replaces this default instance with the supplied value set.
	''' </summary>
	Private m_valueSet As RectangularCoordinatesValueSet = New RectangularCoordinatesValueSet()
	''' <summary>
	''' Gap between the numbering area and the grid; it is added both to OuterWidth and to the
	''' parts' left positions.
	''' </summary>
	Private m_horizontalSpacing As Integer = 4
	Private m_rowSpacing As Integer

	Public Sub New(valueSet As RectangularCoordinatesValueSet)
		MyBase.New()

		m_valueSet = valueSet
	End Sub

	Public Overloads Sub CreateStructure()

        ' The table is not built here; it gets the value set on each format refresh.
        m_coordinatesGrid.Build(m_valueSet)

    End Sub	'CreateStructure

	Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, gridSize As Integer, showAxes As Boolean, task As Integer, rowSpacing As Integer, numberOfColumns As Integer, pointLabelFont As Font, gridLineColor As Color, axesLineColor As Color, gridFontColor As Color, showAxesLabels As Boolean)
		If font Is Nothing Then
			' The fallback font goes only to the table, while the grid always receives
			' pointLabelFont as given.
			font = FontUtilities.GetFullStyleSansSerifFont(12)
		End If

		m_rowSpacing = rowSpacing

		m_coordinatesGrid.Refresh(pointLabelFont, color, keyColor, gridSize, showAxes, task, gridLineColor, axesLineColor, gridFontColor, showAxesLabels)
		' Runs after the grid refresh because it passes the grid's Width, which sizes the table to
		' the grid.
		m_coordinatesTable.Refresh(m_valueSet, font, color, keyColor, m_coordinatesGrid.Width, task, rowSpacing, numberOfColumns)

    End Sub	'RefreshStructureFormat

	Public Overrides Sub CalculateDimensions()
		InnerWidth = m_coordinatesGrid.Width
		OuterWidth = m_coordinatesGrid.Width + m_horizontalSpacing + ExerciseNumberingAreaWidth
		' The fixed 20 matches the gap in SetLocationTop; for example, a 300-high grid and a
		' 100-high table give 420.
		InnerHeight = m_coordinatesGrid.Height + 20 + m_coordinatesTable.Height

    End Sub	'CalculateDimensions

	Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
		MyBase.SetLocationLeft(left, columnWidth)

		' Grid and table get the same left edge, so the table lines up under the grid.
		m_coordinatesGrid.SetLocationLeft(left + ExerciseNumberingAreaWidth + m_horizontalSpacing)
		m_coordinatesTable.SetLocationLeft(left + ExerciseNumberingAreaWidth + m_horizontalSpacing)

    End Sub	'SetLocationLeft

	Public Overrides Sub SetLocationTop(top As Integer)
		MyBase.SetLocationTop(top)

		m_coordinatesGrid.SetLocationTop(top)
		' Table top is the grid bottom plus the same 20-unit gap counted in InnerHeight.
		m_coordinatesTable.SetLocationTop(top + m_coordinatesGrid.Height + 20)

    End Sub	'SetLocationTop

	Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
	End Sub	'ApplyKeyColorChange

	Public Overrides Function Edit() As Boolean
        'Since the editor isn't functioning right now, we will handle this situation.

        Utilities.ShowNoEditorMessage()

        Return (False)

    End Function	'Edit

	Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
		m_coordinatesTable.SetAnswerLineOptions(answerLineOptions)

    End Sub	'SetAnswerLineOptions

	Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
		MyBase.AdjustLocationLeft(leftAdjustment)

		m_coordinatesGrid.AdjustLocationLeft(leftAdjustment)
		m_coordinatesTable.AdjustLocationLeft(leftAdjustment)

    End Sub	'AdjustLocationLeft

	Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
		MyBase.AdjustLocationTop(topAdjustment)

		m_coordinatesGrid.AdjustLocationTop(topAdjustment)
		m_coordinatesTable.AdjustLocationTop(topAdjustment)

    End Sub	'AdjustLocationTop

	Public Overrides Function Clone() As Object
		' MemberwiseClone is shallow, so the number label, grid and table are replaced with their
		' own clones to let the copy be moved without moving the original; the value set stays
		' shared.
		Dim clonedObject As RectangularCoordinatesExercise = DirectCast(MyBase.MemberwiseClone, RectangularCoordinatesExercise)

		'Get the number label.

		clonedObject.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)

		clonedObject.m_coordinatesGrid = DirectCast(m_coordinatesGrid.Clone, RectangularCoordinatesGrid)
		clonedObject.m_coordinatesTable = DirectCast(m_coordinatesTable.Clone, RectangularCoordinatesTable)

		Return (clonedObject)

    End Function	'Clone

	Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
		ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

		' The same offsets are passed to every part because each one already holds its absolute
		' position from the SetLocation calls.
		m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
		m_coordinatesTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub	'Draw

	Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
		Return (Nothing)
	End Function	'WriteXml

End Class	'RectangularCoordinatesExercise
End Namespace
