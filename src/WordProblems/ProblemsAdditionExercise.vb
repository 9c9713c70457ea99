' Lays out and draws one addition word problem on a worksheet: a problem label, a solution label
' 10 units below it, and an optional answer line under the solution. The text comes from the value
' set given to the constructor. CreateStructure builds the two labels under the keys "problem" and
' "solution", and RefreshStructureFormat must run after it to give them text, font, color and
' size. CalculateDimensions or ReCalculateDimensions then sizes the exercise, SetLocationLeft and
' SetLocationTop place its parts, and the Adjust methods shift every part by the same offset. Draw
' shows the solution label only when the answer key is requested.
Imports System.Xml
Imports Microsoft.VisualBasic.ControlChars
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components

Namespace WordProblems
Public Class ProblemsAdditionExercise
    Inherits Exercise
    ''' <summary>
    ''' Holds the labels under the keys "problem" and "solution", which every other method looks up
    ''' by key.
    ''' </summary>
    Private m_labels As New XLabelCollection
    ''' <summary>
    ''' When visible, its Width is added to the exercise height as well as used to draw it.
    ''' </summary>
    Private m_answerLine As New XLine
    Private m_valueSet As New ProblemsAdditionValueSet

    ''' <summary>
    ''' The value set is kept by reference, so text that its CreateQuestion produces later appears
    ''' at the next RefreshStructureFormat.
    ''' </summary>
    Sub New(ByVal valueSet As ProblemsAdditionValueSet)
        m_valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Clearing first means repeated calls still leave exactly one label under each key.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_labels.Clear()
        Dim solutionLabel As New XLabel
        With solutionLabel
            .Alignment = StringAlignment.Near
        End With
        m_labels.Add(solutionLabel, "solution")
        Dim ProblemLabel As New XLabel
        With ProblemLabel
            .Alignment = StringAlignment.Near
        End With
        m_labels.Add(ProblemLabel, "problem")
    End Sub

    ''' <summary>
    ''' A missing font falls back to a sans-serif font built with size argument 12. The text is
    ''' copied from the value set before each label's CalculateDimensions, so the label sizes match
    ''' the current text.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color
        m_labels("solution").Text = m_valueSet.Solution
        m_labels("problem").Text = m_valueSet.ProblemText
        For Each lbl As XLabel In m_labels
            lbl.Font = font
            lbl.CalculateDimensions()
            lbl.Color = color
        Next
        ' This runs after the loop so that the key color replaces the general color the loop gave
        ' the solution label.
        m_labels("solution").Color = keyColor
        m_answerLine.Color = color
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Only the problem label takes the new width, minus the numbering area. For example, newWidth
    ''' 400 with a 30-wide numbering area gives 370. Its height is recomputed for that width before
    ''' the totals are rebuilt.
    ''' </summary>
    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        ' this problem can change in height if resized.

        m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("problem").CalculateHeight()

        'width is always constrained

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' The width follows the problem label alone; the solution label is not measured.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim maxWidth As Integer
        Dim labelWidth As Integer

        labelWidth = m_labels("problem").Width
        maxWidth = labelWidth

        InnerWidth = maxWidth
        OuterWidth = maxWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Stacks the problem height, a fixed 10-unit gap, the solution height and, if visible, the
    ''' answer line width. For example, heights 40 and 14 with a visible line of width 2 give 66.
    ''' SetLocationTop uses the same 10-unit gap, so the two must change together.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = m_labels("problem").Height
        InnerHeight = InnerHeight + 10
        InnerHeight = InnerHeight + m_labels("solution").Height

        If (m_answerLine.Visible) Then
            InnerHeight = InnerHeight + m_answerLine.Width
        End If

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function


    ''' <summary>
    ''' Both labels start right of the numbering area. The answer line starts at the solution label
    ''' and spans the column less the numbering area. For example, left 100, numbering 30 and column
    ''' 300 give X1 130 and X2 400.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim dLeft As Integer = left + ExerciseNumberingAreaWidth
        m_labels("problem").Left = dLeft
        m_labels("solution").Left = dLeft
        m_answerLine.X1 = m_labels("solution").Left
        m_answerLine.X2 = m_labels("solution").Left + columnWidth - (ExerciseNumberingAreaWidth)
    End Sub

    ''' <summary>
    ''' The answer line is horizontal, running along the bottom edge of the solution label.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_labels("problem").Top = top
        m_labels("solution").Top = top + m_labels("problem").Height + 10
        m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height
    End Sub

    ''' <summary>
    ''' Only the solution label carries the key color, as in RefreshStructureFormat.
    ''' </summary>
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

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub


    ''' <summary>
    ''' The labels and the answer line move by the same offset as the base position, which keeps the
    ''' layout from SetLocationLeft and SetLocationTop intact.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each de As XLabel In m_labels
            de.Left = de.Left + leftAdjustment
        Next
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each de As XLabel In m_labels
            de.Top = de.Top + topAdjustment
        Next
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub


    ''' <summary>
    ''' MemberwiseClone copies references only, so each reference member is replaced with its own
    ''' Clone result. Without this, the copy and the original would share the value set, labels,
    ''' answer line and number label.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myClone As ProblemsAdditionExercise

        myClone = MemberwiseClone()

        myClone.m_valueSet = CType(m_valueSet.Clone, ProblemsAdditionValueSet)
        myClone.m_labels = CType(m_labels.Clone, XLabelCollection)
        myClone.m_answerLine = CType(m_answerLine.Clone, XLine)
        myClone.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return myClone
    End Function

    ''' <summary>
    ''' The exercise number is drawn first, then the labels. The answer line is drawn only when
    ''' visible, and it takes neither the string format nor the key flags.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each xl As XLabel In m_labels
            If xl.Key = "solution" Then                     'don't print the key unless needed
                If drawKey Then
                    xl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                xl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
        If (m_answerLine.Visible) Then
            m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        Return Nothing

    End Function


End Class
End Namespace
