' Lays out and draws one division word problem on a page, with a problem label above a solution
' label and an optional answer line under the solution. Text comes from the value set given to the
' constructor. RefreshStructureFormat fills and measures the labels, the dimension methods size
' the exercise from them, and the location methods then place the labels and the line.
' CreateStructure must run before any method that looks labels up by the "problem" and "solution"
' keys, or those lookups find nothing.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.Common

Namespace WordProblems
Public Class ProblemsDivisionExercise
    Inherits Exercise

    'This is the main class for ProblemsDivision

    Private m_labels As New XLabelCollection
    Private m_answerLine As New XLine
    ''' <summary>
    ''' The constructor always replaces this default instance with the value set it is given.
    ''' </summary>
    Private m_valueSet As New ProblemsDivisionValueSet

    Public Sub New(ByVal valueSet As ProblemsDivisionValueSet)
        m_valueSet = valueSet
    End Sub


    Public Overrides Sub CreateStructure()
        'This is where all components are set to their default values

        'First, clear any existing data structures
        m_labels.Clear()

        'And create new ones
        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        ' These keys are used by every later lookup, and Draw checks for "solution" to tell the
        ' key label from the others.
        m_labels.Add(label, "solution")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "problem")
    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        'This subroutine is called when recreating the structure for the exercise set

        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        'Take care of the color first
        Me.Color = color

        ' The text is set before the loop below so that CalculateDimensions measures the new text.
        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText

        For Each label As XLabel In m_labels
            label.Font = font
            label.CalculateDimensions()
            label.Color = color
        Next

        'The key value blocks will be the exception
        'They will use the key color instead
        m_labels("solution").Color = keyColor
        ' This overwrites any color set by SetAnswerLineOptions, so whichever of the two runs last
        ' decides the line's color.
        m_answerLine.Color = color
    End Sub

    Public Overrides Sub CalculateDimensions()
        'Do all the calculations here
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        ' The problem label takes the full width minus the numbering area, and its height is then
        ' recomputed for that width. For example, a newWidth of 400 with a numbering area of 30
        ' gives a label 370 wide.
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        ' Only the problem label sets the width, so a wider solution text does not widen the
        ' exercise.
        Dim width As Integer = m_labels("problem").Width
        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' With a problem height of 40, a solution height of 20 and a visible answer line of width
        ' 2, the result is 40 + 10 + 20 + 2 = 72. The 10 matches the gap that SetLocationTop
        ' leaves between the labels.
        InnerHeight = m_labels("problem").Height
        InnerHeight += 10
        InnerHeight += m_labels("solution").Height
        ' The line's pen width counts as height only while the line is visible.
        If m_answerLine.Visible Then InnerHeight += m_answerLine.Width
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        'Call the base class function
        MyBase.SetLocationLeft(left, columnWidth)

        'Do specific calculations
        left += ExerciseNumberingAreaWidth
        m_labels("problem").Left = left
        m_labels("solution").Left = left

        m_answerLine.X1 = m_labels("solution").Left
        ' The line runs from the labels' left edge to the column's right edge. For example, with
        ' left 100, a numbering area of 30 and a column of 300, the labels sit at 130 and the line
        ' spans 130 to 400.
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        'Call the base class function
        MyBase.SetLocationTop(top)

        m_labels("problem").Top = top
        ' The solution label sits 10 below the problem label, the same gap that
        ' CalculateInnerHeightHorizontal counts.
        m_labels("solution").Top = top + m_labels("problem").Height + 10

        ' Both ends share one Y, so the answer line is horizontal along the solution label's
        ' bottom edge.
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_labels("solution").Color = keyColor
    End Sub
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        'Do specific calculations
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Every label and both line ends move by the same amount, so the layout set by
        ' SetLocationLeft keeps its shape.
        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves the copy sharing the original's objects. Each of them is
        ' therefore cloned, so that moving or recoloring the copy leaves the original unchanged.
        Dim copy As ProblemsDivisionExercise = CType(MyBase.MemberwiseClone(), ProblemsDivisionExercise)
        copy.m_valueSet = CType(m_valueSet.Clone(), ProblemsDivisionValueSet)
        copy.m_labels = CType(m_labels.Clone(), XLabelCollection)
        copy.m_answerLine = CType(m_answerLine.Clone(), XLine)
        copy.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
        Return copy
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each label As XLabel In m_labels
            ' The solution is answer-key content and is drawn only when the key is requested,
            ' while the problem label is always drawn.
            If label.Key = "solution" Then 'This is a key item
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        If m_answerLine.Visible Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing rather than the writer, and writes no XML for this exercise.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        'We are not storing XML information on individual exercises for this 
        'type of exercise generator
        Return Nothing
    End Function
End Class
End Namespace
