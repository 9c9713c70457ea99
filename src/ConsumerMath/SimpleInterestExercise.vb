Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common

Namespace ConsumerMath
''' <summary>
''' Exercise made of two labels keyed "problem" and "solution" plus an answer line. The other
''' methods look labels up by these keys, so CreateStructure must run before them.
''' </summary>
Public Class SimpleInterestExercise
    Inherits Exercise

    Private m_labels As New XLabelCollection
    Private m_answerLine As New XLine
    Private m_valueSet As New SimpleInterestValueSet

    ''' <summary>
    ''' The value set passed in is kept by reference, so later changes to it show up in this
    ''' exercise.
    ''' </summary>
    Public Sub New(ByVal valueSet As SimpleInterestValueSet)
        m_valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()

        ' make sure there are no existing labels when we start
        m_labels.Clear()

        Dim mySolutionLabel As New XLabel
        mySolutionLabel.Alignment = StringAlignment.Near
        m_labels.Add(mySolutionLabel, "solution")

        Dim myProblemLabel As New XLabel
        myProblemLabel.Alignment = StringAlignment.Near
        m_labels.Add(myProblemLabel, "problem")

    End Sub

    ''' <summary>
    ''' Text is assigned before CalculateDimensions so label sizes match the current text. The
    ''' solution colour is set after the loop, because the loop would otherwise overwrite the key
    ''' colour.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        ' set default font if null was passed
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12.0!)
        End If

        ' set the exercise color and the label text
        Me.Color = color
        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText

        For Each label As XLabel In m_labels
            label.Font = font
            label.CalculateDimensions()
            label.Color = color
        Next

        ' make solution the key color
        m_labels("solution").Color = keyColor

        ' format answer line
        m_answerLine.Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()

        ' collection object width is biggest label
        CalculateInnerWidthHorizontal()

        ' height is all labels
        CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' Example: newWidth 300 with a 40-pixel numbering area gives the problem label a width of 260.
    ''' Its height is recalculated for the new wrap before the exercise totals are updated.
    ''' </summary>
    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)

        ' if the width has been forced larger, then re-calc collection "inner" properties.
        ' first, set the bigger width, then adjust the height accordingly

        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        ' handle any changes in width and height
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()

    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        ' Only the problem label sets the width, so a wider solution label is not counted.
        Dim newWidth As Integer = m_labels("problem").Width
        InnerWidth = newWidth
        OuterWidth = newWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The 10-pixel gap here must match the gap SetLocationTop leaves between the problem and
    ''' solution labels.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        ' height is problem label height
        InnerHeight = m_labels("problem").Height

        ' add spacing between problem and solution
        InnerHeight += 10

        ' add height for solution label
        InnerHeight += m_labels("solution").Height

        ' add height for answer line if visible
        If m_answerLine.Visible Then
            ' The line's stroke width is what gets added, so a thicker answer line reserves more
            ' height.
            InnerHeight += m_answerLine.Width
        End If

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' interested in knowing the width of the label for answer positioning
        ' issues when spanning exercises across multiple columns of varying widths.
        Return m_labels("solution").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim myLeft As Integer = left + ExerciseNumberingAreaWidth
        m_labels("problem").Left = myLeft
        m_labels("solution").Left = myLeft

        ' set answer line left and right
        m_answerLine.X1 = m_labels("solution").Left
        ' The line spans the column minus the numbering area, so its right end is left plus
        ' columnWidth. Example: left 50, numbering 40 and column 200 give X1 90 and X2 250.
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - ExerciseNumberingAreaWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)
        ' now set item positions
        m_labels("problem").Top = top
        m_labels("solution").Top = top + m_labels("problem").Height + 10

        ' answer line
        ' set y1 = y2 = to bottom of the solution label
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        ' Equal Y values keep the answer line horizontal along the bottom of the solution label.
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
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub


    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        ' adjust answer line
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next

        ' adjust answer line
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

    ''' <summary>
    ''' MemberwiseClone shares references, so each mutable member is cloned. This lets the copy be
    ''' moved and recoloured without touching the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myClone As SimpleInterestExercise = DirectCast(MyBase.MemberwiseClone(), SimpleInterestExercise)

        myClone.m_valueSet = DirectCast(m_valueSet.Clone(), SimpleInterestValueSet)
        myClone.m_labels = DirectCast(m_labels.Clone(), XLabelCollection)
        myClone.m_answerLine = DirectCast(m_answerLine.Clone(), XLine)
        myClone.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)

        Return myClone

    End Function

    ''' <summary>
    ''' The solution label is drawn only for the answer key. The problem text and the exercise
    ''' number always draw.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each label As XLabel In m_labels

            If label.Key = "solution" Then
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


    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        Return Nothing

    End Function

End Class
End Namespace
