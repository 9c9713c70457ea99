' Lays out and draws a word-problem exercise as two keyed labels, "problem" text with the
' "solution" stacked under it, plus an optional answer line beneath the solution. CreateStructure
' must run first, because every other method looks the labels up by those keys.
' RefreshStructureFormat then copies the value set's text into the labels and sizes them. The
' dimension methods derive the exercise's inner and outer size from the problem label, and the
' location methods place both labels and the line relative to the numbering area. Draw shows the
' solution only when the key is requested.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D

Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.Common

Namespace WordProblems


Public Class ProblemsMultiplicationExercise
    Inherits Exercise

    'fields
    Private m_labels As New XLabelCollection
    ''' <summary>
    ''' Answer line drawn under the solution label; its Width doubles as the extra height reserved
    ''' in CalculateInnerHeightHorizontal when it is visible.
    ''' </summary>
    Private m_answerLine As New XLine
    Private m_valueSet As New ProblemsMultiplicationValueSet

    ' create a new exercise item.
    Public Sub New(ByVal valueSet As ProblemsMultiplicationValueSet)
        MyBase.New()
        m_valueSet = valueSet

    End Sub

    Public Overrides Sub CreateStructure()

        ' Clearing first lets the structure be rebuilt repeatedly without the keys "solution" and
        ' "problem" being added twice.
        m_labels.Clear()

        ' add solution to collection of math labels
        Dim solution As New XLabel
        solution.Alignment = StringAlignment.Near
        m_labels.Add(solution, "solution")

        ' add problem text 
        Dim problemText As New XLabel
        problemText.Alignment = StringAlignment.Near
        m_labels.Add(problemText, "problem")


    End Sub

    ' recalculate label fonts and styles
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        ' A missing font falls back to a 12-size sans-serif font so the labels can still be
        ' measured.
        If (font Is Nothing) Then
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If

        ' change the color of the exercise default color
        Me.Color = color

        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText

        ' Each label gets its font before CalculateDimensions, so its measured size reflects the
        ' new font and the text just assigned.
        For Each item In m_labels
            item.Font = font
            item.CalculateDimensions()
            item.Color = color
        Next

        ' The loop above gave every label the exercise color, so the solution is recolored with
        ' the key color afterwards.
        m_labels("solution").Color = keyColor

        m_answerLine.Color = color

    End Sub

    ' recalculate element's dimensions
    Public Overrides Sub CalculateDimensions()

        ' calculate width(s) for this element
        CalculateInnerWidthHorizontal()

        ' calculate height(s) for this element
        CalculateInnerHeightHorizontal()

    End Sub

    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)

        ' The problem label is fitted to the space left after the numbering area, e.g. newWidth
        ' 400 with a 30-wide numbering area gives 370, and its height is recomputed for that width
        ' before the totals are recalculated.
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        ' calculate width(s) for this element
        CalculateInnerWidthHorizontal()

        ' calculate height(s) for this element
        CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Integer

        width = m_labels("problem").Width

        InnerWidth = width
        ' Outer width adds the numbering area back, so in the example above InnerWidth is 370 and
        ' OuterWidth is 400.
        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        ' start with the height of the problem text
        InnerHeight = m_labels("problem").Height

        ' This 10 must match the gap used in SetLocationTop, or the reserved height would not fit
        ' the placed labels.
        InnerHeight += 10 ' margin between problem text and answer line area

        ' add solution height
        InnerHeight += m_labels("solution").Height

        ' A hidden answer line adds no height.
        If (m_answerLine.Visible = True) Then
            InnerHeight += m_answerLine.Width
        End If

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer

        Return m_labels("solution").Width

    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        Dim l As Integer

        MyBase.SetLocationLeft(left, columnWidth)

        l = left
        ' Both labels start right of the numbering area, e.g. left 50 with a 30-wide area puts
        ' them at 80.
        l += ExerciseNumberingAreaWidth

        m_labels("problem").Left = l
        m_labels("solution").Left = l
        m_answerLine.X1 = m_labels("solution").Left
        ' The line spans the column minus the numbering area, e.g. columnWidth 300 gives X2 = 80 +
        ' 300 - 30 = 350.
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth


    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        m_labels("problem").Top = top
        ' The solution sits 10 below the problem, e.g. top 100 and problem height 40 put it at
        ' 150; a 20-high solution then puts the answer line at 170.
        m_labels("solution").Top = top + m_labels("problem").Height + 10

        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height


    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_labels("solution").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean

        ' called from form unplugged
        Utilities.ShowNoEditorMessage()
        ' False tells the caller no change was made.
        Return False

    End Function

    ''' <summary>
    ''' Answer may be formatted for html/xml or something
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function AcquireFormattedSolution() As String

        Return m_valueSet.Solution

    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Labels and line are shifted by the same amount, which keeps their layout relative to
        ' each other intact.
        For Each item In m_labels
            item.Left += leftAdjustment
        Next
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        For Each item In m_labels
            item.Top += topAdjustment
        Next
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment

    End Sub

    Public Overrides Function Clone() As Object

        ' shallow copy this object and reference the shallow copy to the cloned object
        Dim cloned As ProblemsMultiplicationExercise = DirectCast(Me.MemberwiseClone(), ProblemsMultiplicationExercise)

        ' deep copy any objects that require it and reference from the cloned object
        cloned.m_valueSet = DirectCast(Me.m_valueSet.Clone(), ProblemsMultiplicationValueSet)
        ' The copied references are replaced with clones, so moving or restyling the clone does
        ' not go through this exercise's labels, line or value set.
        cloned.m_labels = DirectCast(Me.m_labels.Clone(), XLabelCollection)
        cloned.m_answerLine = DirectCast(Me.m_answerLine.Clone(), XLine)
        ' base class items
        cloned.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)

        Return cloned

    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ' draw exercise letter
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' draw problem text, and the answer when drawing the key
        For Each item In m_labels
            ' The solution label is drawn only for the answer key, while the answer line below is
            ' drawn either way when visible.
            If (item.Key = "solution") Then
                If (drawKey) Then
                    item.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                item.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        If (m_answerLine.Visible = True) Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If

    End Sub

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        Return Nothing

    End Function

End Class

End Namespace
