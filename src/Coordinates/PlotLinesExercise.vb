' Lays out and draws an exercise made of a coordinate grid stacked above a table, both fed by one
' value set and placed beside the exercise number. CreateStructure builds the grid from the value
' set. RefreshStructureFormat then formats the grid before the table, because the table is sized
' to the grid's width. After that, CalculateDimensions and the location methods use both parts'
' sizes. A fixed 20-unit vertical gap between grid and table appears in both the height
' calculation and the table's top position, so the two must change together.
Namespace Coordinates
Public Class PlotLinesExercise
Inherits Items.Exercise
    Private m_coordinatesGrid As New PlotLinesGrid
    Private m_coordinatesTable As New PlotLinesTable
    Private m_valueSet As New PlotLinesValueSet
    ''' <summary>
    ''' Gap between the numbering area and the grid and table; it is counted in OuterWidth and in
    ''' both left positions, keeping size and placement consistent.
    ''' </summary>
    Private m_horizontalSpacing As Integer = 4
    Private m_rowSpacing As Integer
    ''' <summary>
    ''' Replaces the default value set; the grid and table stay unbuilt until CreateStructure and
    ''' RefreshStructureFormat run.
    ''' </summary>
    Public Sub New(ByVal valueSet As PlotLinesValueSet)
        m_valueSet = valueSet
    End Sub
    Public Sub CreateStructure()
        m_coordinatesGrid.Build(m_valueSet)
    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal gridSize As Integer, ByVal showAxes As Boolean, ByVal task As Integer, ByVal rowSpacing As Integer, ByVal numberOfColumns As Integer, ByVal pointLabelFont As Font, ByVal gridLineColor As Color, ByVal axesLineColor As Color, ByVal gridFontColor As Color, ByVal showAxesLabels As Boolean)
        ' The fallback font applies only to the table; the grid takes pointLabelFont instead.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        m_rowSpacing = rowSpacing
        m_coordinatesGrid.Refresh(pointLabelFont, color, keyColor, gridSize, showAxes, task, gridLineColor, axesLineColor, gridFontColor, showAxesLabels)
        ' Must follow the grid refresh, since the table receives the grid's current width.
        m_coordinatesTable.Refresh(m_valueSet, font, color, keyColor, m_coordinatesGrid.Width, task, rowSpacing, numberOfColumns)
    End Sub
    Public Overrides Sub CalculateDimensions()
        InnerWidth = m_coordinatesGrid.Width
        ' For example, a grid width of 300 with a numbering area of 30 gives 300 + 4 + 30 = 334.
        OuterWidth = m_coordinatesGrid.Width + m_horizontalSpacing + ExerciseNumberingAreaWidth
        ' With grid height 300 and table height 100, InnerHeight is 420; the 20 matches the offset
        ' used for the table top in SetLocationTop.
        InnerHeight = m_coordinatesGrid.Height + 20 + m_coordinatesTable.Height
    End Sub
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Grid and table share one left edge, to the right of the numbering area plus spacing.
        m_coordinatesGrid.SetLocationLeft(left + ExerciseNumberingAreaWidth + m_horizontalSpacing)
        m_coordinatesTable.SetLocationLeft(left + ExerciseNumberingAreaWidth + m_horizontalSpacing)
    End Sub
    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        m_coordinatesGrid.SetLocationTop(top)
        ' Places the table 20 below the grid's bottom, matching the gap counted in
        ' CalculateDimensions.
        m_coordinatesTable.SetLocationTop(top + m_coordinatesGrid.Height + 20)
    End Sub
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)

    End Sub
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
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
        ' MemberwiseClone is shallow, so the number, grid and table are replaced with their own
        ' clones to let the copy be repositioned independently; the value set stays shared.
        Dim ex As PlotLinesExercise = CType(MemberwiseClone(), PlotLinesExercise)
        ex.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)
        ex.m_coordinatesGrid = CType(Me.m_coordinatesGrid.Clone, PlotLinesGrid)
        ex.m_coordinatesTable = CType(Me.m_coordinatesTable.Clone, PlotLinesTable)
        Return ex
    End Function
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' Each part keeps its own location, so all three receive the same offsets and zoom.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_coordinatesGrid.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_coordinatesTable.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub
    Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
