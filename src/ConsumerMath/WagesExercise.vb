' Lays out and draws a wages word problem as a problem label above a solution label, with an
' optional answer line under the solution. The text comes from the value set passed to the
' constructor. CreateStructure must run before RefreshStructureFormat and the layout methods,
' since they look labels up by the keys "problem" and "solution". Sizing runs through
' CalculateDimensions or ReCalculateDimensions, SetLocationLeft and SetLocationTop then place the
' pieces, and the Adjust methods shift them afterwards.
Namespace ConsumerMath
Public Class WagesExercise
    Inherits Items.Exercise

    Private m_labels As New Components.XLabelCollection
    Private m_answerLine As New Components.XLine

    ''' <summary>
    ''' The value set given to the constructor replaces this default instance.
    ''' </summary>
    Private m_valueSet As New WagesValueSet

    Public Sub New(valueSet As WagesValueSet)
        m_valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()

        ' Clearing first lets CreateStructure run again without stacking a second pair of labels.
        m_labels.Clear()
        Dim lblSolution As New Components.XLabel
        lblSolution.Alignment = StringAlignment.Near
        m_labels.Add(lblSolution, "solution") 'first is solution

        Dim lblProblem As New Components.XLabel
        lblProblem.Alignment = StringAlignment.Near
        m_labels.Add(lblProblem, "problem")

    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        ' A missing font falls back to a 12-point sans-serif font.
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        End If

        Me.Color = color

        'label font, text, colors
        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText
        ' Each label measures itself from its text and font here, so the text has to be assigned
        ' before this loop.
        For Each lbl In m_labels
            lbl.Font = font
            lbl.CalculateDimensions()
            lbl.Color = color
        Next

        ' Set after the loop so the key color overrides the common color given to every label.
        m_labels("solution").Color = keyColor
        m_answerLine.Color = color


    End Sub


    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Public Overrides Sub ReCalculateDimensions(newWidth As Integer)
        ' The problem label takes the full width minus the numbering area, and its height is
        ' recalculated for that width; e.g. newWidth 400 with a 40-wide numbering area gives a
        ' 360-wide label.
        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        ' Only the problem label's width counts, so a wider solution label does not widen the
        ' exercise.
        Dim problemWidth As Integer = m_labels("problem").Width
        InnerWidth = problemWidth
        OuterWidth = problemWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        ' Height stacks the problem, a 10-unit gap, the solution and the line's width when
        ' visible; e.g. 40 + 10 + 20 + 2 = 72. The 10 must match the gap SetLocationTop leaves.
        InnerHeight = m_labels("problem").Height

        'spacer between problem and answer
        InnerHeight += 10

        InnerHeight += m_labels("solution").Height
        If m_answerLine.Visible = True Then InnerHeight += m_answerLine.Width

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        'labels
        Dim labelLeft = left + ExerciseNumberingAreaWidth
        m_labels("problem").Left = labelLeft
        m_labels("solution").Left = labelLeft

        'answer line
        m_answerLine.X1 = m_labels("solution").Left
        ' The line runs from the solution label to the column's right edge; e.g. left 100, column
        ' 300, numbering 40 puts the labels at 140 and the line from 140 to 400.
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth

    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        'labels
        m_labels("problem").Top = top

        'spacer between problem and answer
        m_labels("solution").Top = top + m_labels("problem").Height + 10

        'answer line
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        ' Both ends share one Y, so the line is horizontal along the bottom of the solution label.
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height

    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        'apply key color to shaded text
        m_labels("solution").Color = keyColor
    End Sub


    Public Overrides Function Edit() As Boolean
        ' Shows a message instead of opening an editor and returns False.
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        'answer line options
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each lbl In m_labels
            lbl.Left += leftAdjustment
        Next
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each lbl In m_labels
            lbl.Top += topAdjustment
        Next
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment

    End Sub

    Public Overrides Function Clone() As Object

        Dim myWagesExercise As WagesExercise
        ' MemberwiseClone shares references, so the value set, labels, line and exercise number
        ' are cloned separately and the copy can be moved or restyled on its own.
        myWagesExercise = CType(MyBase.MemberwiseClone(), WagesExercise)

        myWagesExercise.m_valueSet = CType(m_valueSet.Clone(), WagesValueSet)
        myWagesExercise.m_labels = CType(m_labels.Clone(), Components.XLabelCollection)
        myWagesExercise.m_answerLine = CType(m_answerLine.Clone(), Components.XLine)

        myWagesExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), Components.XLabel)

        Return myWagesExercise

    End Function


    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        'exercise number
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'draw labels
        For Each lbl In m_labels
            ' The solution label appears only when the key is drawn; every other label is always
            ' drawn.
            If lbl.Key = "solution" Then
                If drawKey = True Then
                    lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        'draw answer line
        If m_answerLine.Visible = True Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If

    End Sub

    Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
End Namespace
