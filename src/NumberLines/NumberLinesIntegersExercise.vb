' Represents one number-line exercise by holding a value set and a number line object. It builds
' the line from the value set's points and placement points, and forwards formatting, positioning,
' drawing and key color changes to that line. Its size is the line's size, with the numbering area
' added to the outer width, and the line is placed to the right of that area.
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Items

Namespace NumberLines
Public Class NumberLinesIntegersExercise
    Inherits Exercise

#Region "Class Level Variables and Constructors"

    ''' <summary>
    ''' Defaults to new instances, so the parameterless constructor still leaves usable objects. The
    ''' other constructor replaces the value set with the one passed in.
    ''' </summary>
    Private m_numberLine As New NumberLinesIntegersNumberLine
    Private m_valueSet As New NumberLinesIntegersValueSet

    Public Sub New()
        MyBase.New()
        'this is just a dummy constructor
    End Sub

    ''' <summary>
    ''' Keeps the caller's value set instance, so the set and this exercise refer to the same
    ''' object.
    ''' </summary>
    Public Sub New(ByVal valueSet As NumberLinesIntegersValueSet)
        MyBase.New()
        m_valueSet = valueSet
    End Sub

#End Region

#Region "Overrides"

    'Edit Routine Overrides
    Public Overrides Sub CreateStructure()
        ' Build uses the value set's current points, so CreatePoints or CreatePointsAfterOpen has
        ' to have run first.
        m_numberLine.Build(m_valueSet.Points, m_valueSet.PlacementPoints)
    End Sub

    Public Overloads Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color, _
                                                ByVal showPlacementPoints As Boolean, _
                                                ByVal lineColor As Color, ByVal lineWidth As Integer, _
                                                ByVal lineFont As Font, ByVal lineFontColor As Color)
        m_numberLine.Refresh(myFont, myColor, keyColor, showPlacementPoints, lineColor, lineWidth, lineFont, lineFontColor)
    End Sub

    Public Overloads Sub Setup(ByVal columnWidth As Integer)
        ' The line gets the space left beside the exercise number, so a column of 500 with a
        ' numbering area of 40 leaves 460.
        m_numberLine.Setup(columnWidth - ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        'Width is based on the number line width
        InnerWidth = m_numberLine.Width
        ' Inner width is the line alone, and outer width adds the numbering area, so 460 plus 40
        ' gives 500.
        OuterWidth = m_numberLine.Width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        'Height is based on the number line height
        InnerHeight = m_numberLine.Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The line starts after the numbering area, while the base places the number at left.
        Dim left2 As Integer = left + ExerciseNumberingAreaWidth
        m_numberLine.SetLocationLeft(left2)
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_numberLine.SetLocationTop(top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_numberLine.ApplyKeyColorChange(keyColor)
    End Sub

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        m_numberLine.SetAnswerLineOptions(answerLineOptions)
    End Sub

    ''' <summary>
    ''' Shows the no-editor message and reports no change, so the set's EditItem returns False for
    ''' these exercises.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_numberLine.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_numberLine.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' The value set, number line and exercise number label are replaced with their own clones
    ''' instead of the references MemberwiseClone copies.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'Clone Simple Members
        Dim newNumberLinesIntegersExercise As NumberLinesIntegersExercise = CType(Me.MemberwiseClone(), NumberLinesIntegersExercise)
        'Clone Reference Members
        newNumberLinesIntegersExercise.m_valueSet = CType(m_valueSet.Clone(), NumberLinesIntegersValueSet)
        newNumberLinesIntegersExercise.m_numberLine = CType(m_numberLine.Clone(), NumberLinesIntegersNumberLine)
        newNumberLinesIntegersExercise.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)
        Return newNumberLinesIntegersExercise
    End Function

    ''' <summary>
    ''' Draws the exercise number first and then the number line, passing each the same offsets,
    ''' zoom, key flag and printer flag.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                              ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, _
                              ByVal toPrinter As Boolean)
        'Draw exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        If drawKey Then
        End If

        'Draw number line
        m_numberLine.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class
End Namespace
