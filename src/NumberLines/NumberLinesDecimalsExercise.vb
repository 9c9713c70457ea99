' Wraps a decimal number line as a worksheet exercise. It builds the line from a value set's
' points and placement points, then passes formatting, sizing, positioning, key colour,
' answer-line options and drawing on to that line. The base exercise keeps the numbering area to
' the left of the line. Widths and heights are read back from the line, so they reflect whatever
' the line was last built and set up with.
Namespace NumberLines
Public Class NumberLinesDecimalsExercise
    Inherits Items.Exercise

#Region " Variables "

    ''' <summary>
    ''' Both fields start as new default instances, so an exercise made with the parameterless
    ''' constructor still has a line and a value set to work with.
    ''' </summary>
    Private m_numberLine As New NumberLinesDecimalsNumberLine
    Private m_valueSet As New NumberLinesDecimalsValueSet

#End Region

#Region " Constructor "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Only the value set is replaced here; the number line stays empty until CreateStructure
    ''' builds it from this set.
    ''' </summary>
    Public Sub New(valueSet As NumberLinesDecimalsValueSet)
        m_valueSet = valueSet
    End Sub

#End Region

#Region " Create "

    Public Overrides Sub CreateStructure()
        m_numberLine.Build(m_valueSet.Points, m_valueSet.PlacementPoints)
    End Sub

#End Region

#Region " Refresh "

    Public Sub RefreshStructureFormat(myFont As Font, myColor As Color, keyColor As Color, showPlacementPoints As Boolean, lineColor As Color, lineWidth As Integer, lineFont As Font, lineFontColor As Color)
        m_numberLine.Refresh(myFont, myColor, keyColor, showPlacementPoints, lineColor, lineWidth, lineFont, lineFontColor)
    End Sub

#End Region

#Region " Setup "

    Public Sub Setup(columnWidth As Integer)
        m_numberLine.Setup(columnWidth - ExerciseNumberingAreaWidth)
    End Sub

#End Region

#Region " Calculate "

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        InnerWidth = m_numberLine.Width
        ' Outer width adds the numbering area back onto the line's width, so in the example above
        ' a 360-wide line gives an outer width of 400.
        OuterWidth = m_numberLine.Width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        InnerHeight = m_numberLine.Height
    End Sub

#End Region

#Region " Location "

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The line starts just right of the numbering area, while its top matches the exercise
        ' top.
        Dim leftPoint As Integer = left + ExerciseNumberingAreaWidth
        m_numberLine.SetLocationLeft(leftPoint)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        m_numberLine.SetLocationTop(top)
    End Sub

#End Region

#Region " Properties "

    Public Overrides Sub ApplyKeyColorChange(keyColor As System.Drawing.Color)
        m_numberLine.ApplyKeyColorChange(keyColor)
    End Sub

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        m_numberLine.SetAnswerLineOptions(answerLineOptions)
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

#End Region

#Region " Acquire "

    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function

#End Region

#Region " Adjust "

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_numberLine.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_numberLine.AdjustLocationTop(topAdjustment)
    End Sub

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares references, so the value set, line and exercise number are each
        ' replaced with their own Clone results rather than shared with the original.
        Dim copy As NumberLinesDecimalsExercise = MyBase.MemberwiseClone()

        copy.m_valueSet = m_valueSet.Clone()
        copy.m_numberLine = m_numberLine.Clone()
        copy.ExerciseNumber = ExerciseNumber.Clone()

        Return copy
    End Function

#End Region

#Region " Draw "

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        'draw the exerciseNumber
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        If drawKey Then
        End If

        ' The line is drawn after the exercise number, using the same offsets, zoom and key flag.
        m_numberLine.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

#End Region

#Region " WriteXml "

    Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
End Namespace
