' Lays out an exercise as a coordinate grid with a table of coordinate values beneath it, both
' driven by one value set. CreateStructure builds the grid, then RefreshStructureFormat formats
' the grid and sizes the table to the grid's width, so CalculateDimensions and the location
' methods rely on those sizes. Moving, drawing and cloning are passed on to the exercise number,
' grid and table.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.Common

Namespace Coordinates
Public Class SingleRectangularCoordinatesExercise
    Inherits Exercise

    Dim m_coordinatesGrid As New SingleRectangularCoordinatesGrid
    Private m_coordinatesTable As New SingleRectangularCoordinatesTable
    Dim m_valueSet As New SingleRectangularCoordinatesValueSet
    ''' <summary>
    ''' Gap between the numbering area and the left edge of the grid and table, also counted in
    ''' OuterWidth.
    ''' </summary>
    Dim m_horizontalSpacing As Integer = 4
    Dim m_rowspacing As Integer

    ''' <summary>
    ''' Only stores the set; the grid is not built until CreateStructure is called.
    ''' </summary>
    Sub New(ByVal valueSet As SingleRectangularCoordinatesValueSet)
        '++ Set paramters
        m_valueSet = valueSet
    End Sub

    Public Sub CreateStructure()
        m_coordinatesGrid.Build(m_valueSet)
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer, ByVal rowSpacing As Integer, ByVal numberOfColumns As Integer, ByVal pointLabelFont As Font, ByVal gridLineColor As Color, ByVal axesLineColor As Color, ByVal gridFontColor As Color, ByVal showAxesLabels As Boolean)
        ' The fallback font applies to the table only; grid point labels use pointLabelFont.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        m_rowspacing = rowSpacing
        m_coordinatesGrid.Refresh(pointLabelFont, color, keyColor, gridSize, showAxes, task, gridLineColor, axesLineColor, gridFontColor, showAxesLabels)
        ' Runs after the grid refresh because it reads the grid's freshly computed Width.
        m_coordinatesTable.Refresh(m_valueSet, font, color, keyColor, m_coordinatesGrid.Width, task, rowSpacing, numberOfColumns)
    End Sub

    Public Overrides Sub CalculateDimensions()
        '++ Calculate inner Dimensions
        InnerWidth = m_coordinatesGrid.Width
        '++ Calculate outer Dimensions
        OuterWidth = m_coordinatesGrid.Width + m_horizontalSpacing + ExerciseNumberingAreaWidth
        ' The 20 is the vertical gap also used in SetLocationTop, e.g. grid height 200 and table
        ' height 60 give 280.
        InnerHeight = m_coordinatesGrid.Height + 20 + m_coordinatesTable.Height
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        '++ Make the simple assumption that the exercise is the same width as the column width
        MyBase.SetLocationLeft(left, columnWidth)
        ' Grid and table share one left edge, e.g. left 10 with numbering width 30 gives 44.
        m_coordinatesGrid.SetLocationLeft(left + ExerciseNumberingAreaWidth + m_horizontalSpacing)
        m_coordinatesTable.SetLocationLeft(left + ExerciseNumberingAreaWidth + m_horizontalSpacing)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        m_coordinatesGrid.SetLocationTop(top)
        ' Places the table below the grid with the same 20-unit gap counted in InnerHeight;
        ' changing one without the other makes the layout disagree with the reported height.
        m_coordinatesTable.SetLocationTop(top + 20 + m_coordinatesGrid.Height)
    End Sub

    ''' <summary>
    ''' Does nothing; the key colour reaches grid and table only through RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As System.Drawing.Color)
    End Sub

    Public Overrides Function Edit() As Boolean
        '++ This should be implemented at the ExercisePage level
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
        m_coordinatesTable.SetAnswerLineOptions(answerLineOptions)
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_coordinatesGrid.AdjustLocationLeft(leftAdjustment)
        m_coordinatesTable.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_coordinatesGrid.AdjustLocationTop(topAdjustment)
        m_coordinatesTable.AdjustLocationTop(topAdjustment)
    End Sub

    Public Overrides Function Clone() As Object
        Dim cloned As SingleRectangularCoordinatesExercise

        ' MemberwiseClone copies references, so the number, grid and table are replaced by their
        ' own clones and later moves of the copy leave the original in place; the value set stays
        ' shared.
        cloned = MyBase.MemberwiseClone
        cloned.ExerciseNumber = ExerciseNumber.Clone
        cloned.m_coordinatesGrid = m_coordinatesGrid.Clone
        cloned.m_coordinatesTable = m_coordinatesTable.Clone

        Return cloned
    End Function

    ''' <summary>
    ''' The exercise number, grid and table each draw at their own stored location plus the given
    ''' offsets.
    ''' </summary>
    Public Overrides Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_coordinatesTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
