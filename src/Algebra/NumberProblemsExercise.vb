Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Properties

Namespace Algebra
    ''' <summary>
    ''' Lays out one number problem as a solution label on the left, with an answer line under it,
    ''' and the problem text to its right. The solution label is drawn only when the answer key is
    ''' requested.
    ''' </summary>
    Public Class NumberProblemsExercise
        Inherits Exercise

        ''' <summary>
        ''' Holds two labels under the keys "solution" and "problem". CreateStructure must run
        ''' before any method here indexes them by key.
        ''' </summary>
        Private m_labels As New XLabelCollection
        ''' <summary>
        ''' Horizontal line under the solution label, running AnswerLineWidth from the solution
        ''' label's left edge.
        ''' </summary>
        Private m_answerLine As New XLine

        Private m_valueSet As New NumberProblemsValueSet

        ''' <summary>
        ''' Stores the supplied value set, replacing the default one built at the field.
        ''' </summary>
        Public Sub New(ByVal valueSet As NumberProblemsValueSet)
            m_valueSet = valueSet
        End Sub

        Public Overrides Sub CreateStructure()
            ' Clearing first means a repeated call rebuilds the two keyed labels instead of adding
            ' duplicate keys.
            m_labels.Clear()

            'Solution
            Dim solution As New XLabel
            solution.Alignment = StringAlignment.Near
            m_labels.Add(solution, "solution")

            'Problem text
            Dim problem As New XLabel
            problem.Alignment = StringAlignment.Near
            m_labels.Add(problem, "problem")


        End Sub

        ''' <summary>
        ''' Copies the texts from the value set, then applies the font and color and measures each
        ''' label. It must follow CreateStructure and come before CalculateDimensions, which reads
        ''' the measured sizes. A null font falls back to a 12-point sans-serif font.
        ''' </summary>
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12)
            End If

            Me.Color = color

            m_labels("solution").Text = m_valueSet.ProblemSolution
            m_labels("problem").Text = m_valueSet.ProblemText

            For Each l As XLabel In m_labels
                l.Font = font
                l.CalculateDimensions()
                l.Color = color
            Next

            ' Runs after the loop so the key color overrides the common color the loop gave the
            ' solution label.
            m_labels("solution").Color = keyColor

            m_answerLine.Color = color
        End Sub

        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
            'Set the width of the prompt component
            m_labels("problem").Width = newWidth - ExerciseNumberingAreaWidth - AnswerLineWidth - 4

            'Recalculate its height
            m_labels("problem").CalculateHeight()

            CalculateInnerWidthHorizontal()

            CalculateInnerHeightHorizontal()
        End Sub

        Private Sub CalculateInnerWidthHorizontal()
            'Set local variable for easier execution
            Dim innerWidth As Integer

            ' Inner width sums the solution label's measured width, a 4-unit gap and the problem
            ' width. Outer width then adds the numbering area.
            innerWidth += m_labels("solution").Width
            innerWidth += 4
            innerWidth += m_labels("problem").Width

            Me.InnerWidth = innerWidth
            Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' Only the problem label sets the height, so a taller solution label does not enlarge the
        ''' exercise.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            'Set the overall height of the exercise, using the prompt height
            Me.InnerHeight = m_labels("problem").Height
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            'Return the answer label width
            Return m_labels("solution").Width
        End Function

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            'Set the MyBase.Left location
            MyBase.SetLocationLeft(left, columnWidth)

            'Set local variable for easier execution
            Dim l As Integer
            ' With left 10, numbering area 30 and AnswerLineWidth 100, the solution label sits at
            ' 40. The problem sits at 144, and the answer line runs from 40 to 140.
            l = left + ExerciseNumberingAreaWidth

            'Set the left location of the solution label
            m_labels("solution").Left = l

            'Set the left location of the prompt
            l += AnswerLineWidth + 4
            m_labels("problem").Left = l

            'Set the answer line position 
            m_answerLine.X1 = m_labels("solution").Left
            m_answerLine.X2 = m_labels("solution").Left + AnswerLineWidth

        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            'Set the MyBase.Top location
            MyBase.SetLocationTop(top)

            'Set the top location of all the label
            For Each l As XLabel In m_labels
                ' Every label shares the exercise's top. The answer line is then placed at the
                ' solution label's bottom edge, with Y1 equal to Y2 so the line stays horizontal.
                l.Top = Me.Top
            Next

            'Set the answer line position
            m_answerLine.Y1 = m_labels("solution").Top + m_labels("solution").Height
            m_answerLine.Y2 = m_labels("solution").Top + m_labels("solution").Height

        End Sub

        ''' <summary>
        ''' Only the solution label shows key content, so it is the only one recolored.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
            'Update color of the solution label to the new key color
            m_labels("solution").Color = keyColor
        End Sub

        Public Overrides Function Edit() As Boolean
            ' This exercise type has no editor, so the user is told so and False is returned.
            Utilities.ShowNoEditorMessage()
            Return False
        End Function


        Public Overrides Function AcquireFormattedSolution() As String
            ' The solution text is returned exactly as the value set holds it, with no extra
            ' formatting.
            Return m_valueSet.ProblemSolution
        End Function


        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Common.AnswerLineProperties)
            ' RefreshStructureFormat later sets the line color to the exercise color, so the order
            ' of these calls decides the final color.
            m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
            m_answerLine.Color = answerLineOptions.MyAnswerLineColor
            m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            'Adjust MyBase.Left location
            MyBase.AdjustLocationLeft(leftAdjustment)

            'Adjust the left location of all the labels
            For Each l As XLabel In m_labels
                ' Labels and line move by the same offset, so their layout relative to each other
                ' is kept.
                l.Left = l.Left + leftAdjustment
            Next

            'Adjust the answer line position
            m_answerLine.X1 += leftAdjustment
            m_answerLine.X2 += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            'Adjust MyBase.Top location
            MyBase.AdjustLocationTop(topAdjustment)

            'Adjust the top location of all the labels
            For Each l As XLabel In m_labels
                l.Top = l.Top + topAdjustment
            Next

            'Adjust the answer line position
            m_answerLine.Y1 += topAdjustment
            m_answerLine.Y2 += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references only. The value set, labels, answer line and
            ' exercise number are therefore cloned separately, so moving or restyling the copy
            ' leaves the original untouched.
            Dim retObj As NumberProblemsExercise = DirectCast(Me.MemberwiseClone(), NumberProblemsExercise)

            'Reassign all properties that should not be spawned as pointers

            retObj.m_valueSet = DirectCast(m_valueSet.Clone(), NumberProblemsValueSet)
            retObj.m_labels = DirectCast(m_labels.Clone(), XLabelCollection)
            retObj.m_answerLine = DirectCast(m_answerLine.Clone(), XLine)

            'Base class stuff
            retObj.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), XLabel)

            Return retObj
        End Function


        Public Overloads Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' The exercise number is drawn first, then each label. The solution label is skipped
            ' unless drawKey is set, and the answer line is drawn only when it is visible.
            Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            'Draw components
            For Each l As XLabel In m_labels
                If l.Key = "solution" Then
                    If drawKey Then
                        l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next

            'Draw the lines
            If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        End Sub


        Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            Return Nothing
        End Function


    End Class
End Namespace
