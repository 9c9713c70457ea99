' Lays out a lowest-common-multiple exercise in one row: the two values right-aligned on the left,
' their lists of multiples in a middle column, and the solution on the right with an answer line
' under it. CreateStructure builds five keyed labels and one keyed line. RefreshStructureFormat
' fills them from the value set and records the three column widths. CalculateDimensions or
' ReCalculateDimensions turns those widths into sizes, and SetLocationLeft and SetLocationTop
' place every label and line. CreateExpandedLines adds extra answer lines across the multiples
' column, and these lines are only positioned if they exist before the two SetLocation calls.
Imports ZallaLor.MathResourceStudio6.MyMath.Utilities
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml

Namespace Numeration
Public Class LowestCommonMultipleExercise
    Inherits Exercise

    ''' <summary>
    ''' Every method looks labels up by the keys "value1", "value2", "multiples1", "multiples2" and
    ''' "solution", so CreateStructure must run before any of them.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection
    ''' <summary>
    ''' One set of lines per value, spanning the multiples column; CreateExpandedLines refills them,
    ''' and CreateStructure does not clear them.
    ''' </summary>
    Private m_expandedLines1 As New XLineCollection
    Private m_expandedLines2 As New XLineCollection
    Private m_valueSet As New LowestCommonMultipleValueSet
    ''' <summary>
    ''' RefreshStructureFormat sets all three widths, and ReCalculateDimensions resets
    ''' MaxMultiplesWidth; the layout methods read these widths, so formatting has to come first.
    ''' </summary>
    Public Property MaxValuesWidth As Integer
    Public Property MaxMultiplesWidth As Integer
    Public Property MaxSolutionWidth As Integer

    Public Sub New(valueSet As LowestCommonMultipleValueSet)
        m_valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        m_labels.Clear()
        m_lines.Clear()

        Dim newXLabel As XLabel

        newXLabel = New XLabel
        ' The value labels are Far-aligned, and SetLocationLeft also places them so that their
        ' right edges line up.
        newXLabel.Alignment = StringAlignment.Far
        m_labels.Add(newXLabel, "value1")

        newXLabel = New XLabel
        newXLabel.Alignment = StringAlignment.Far
        m_labels.Add(newXLabel, "value2")

        newXLabel = New XLabel
        newXLabel.Alignment = StringAlignment.Near
        m_labels.Add(newXLabel, "multiples1")

        newXLabel = New XLabel
        newXLabel.Alignment = StringAlignment.Near
        m_labels.Add(newXLabel, "multiples2")

        newXLabel = New XLabel
        newXLabel.Alignment = StringAlignment.Far
        m_labels.Add(newXLabel, "solution")

        Dim newXLine As XLine

        newXLine = New XLine
        m_lines.Add(newXLine, "solution")
    End Sub

    ''' <summary>
    ''' Value labels take the plain color, while the multiples and solution labels take keyColor,
    ''' since those three show the answer.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        For Each l In m_labels
            Select Case l.Key
                Case "value1"
                    l.Text = NumberToCurrentCultureFormat(m_valueSet.Value1)
                    l.Font = font
                    l.Color = color
                Case "value2"
                    l.Text = NumberToCurrentCultureFormat(m_valueSet.Value2)
                    l.Font = font
                    l.Color = color
                Case "multiples1"
                    l.Text = m_valueSet.Multiples1
                    l.Font = font
                    l.Color = keyColor
                Case "multiples2"
                    l.Text = m_valueSet.Multiples2
                    l.Font = font
                    l.Color = keyColor
                Case "solution"
                    l.Text = m_valueSet.Solution
                    l.Font = font
                    l.Color = keyColor
            End Select
            ' Each label is measured only after its text and font are set, because the width
            ' comparisons below read these measurements.
            l.CalculateDimensions()
        Next
        For Each l As XLine In m_lines
            l.Color = color
        Next
        'set width variables
        If m_labels("value1").Width > m_labels("value2").Width Then
            MaxValuesWidth = m_labels("value1").Width
        Else
            MaxValuesWidth = m_labels("value2").Width
        End If
        If m_labels("multiples1").Width > m_labels("multiples2").Width Then
            MaxMultiplesWidth = m_labels("multiples1").Width
        Else
            MaxMultiplesWidth = m_labels("multiples2").Width
        End If
        MaxSolutionWidth = m_labels("solution").Width
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Public Overrides Sub ReCalculateDimensions(newWidth As Integer)
        ' Both multiples labels are forced to the row width minus the numbering area so their text
        ' wraps, and their heights are then measured at that width. Because both get the same
        ' width, the comparison below always yields newWidth minus ExerciseNumberingAreaWidth.
        m_labels("multiples1").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("multiples1").CalculateHeight()
        m_labels("multiples2").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("multiples2").CalculateHeight()

        If m_labels("multiples1").Width > m_labels("multiples2").Width Then
            MaxMultiplesWidth = m_labels("multiples1").Width
        Else
            MaxMultiplesWidth = m_labels("multiples2").Width
        End If

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim newInnerWidth As Integer

        ' Uses a 4 px left margin and two 15 px gaps, matching SetLocationLeft. For example,
        ' widths 30, 200 and 40 give 4+30+15+200+15+40 = 304.
        newInnerWidth = 4 + MaxValuesWidth + 15 + MaxMultiplesWidth + 15 + MaxSolutionWidth
        InnerWidth = newInnerWidth
        OuterWidth = newInnerWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' The two multiples rows are stacked; the value and solution labels sit within those rows,
        ' so they add no height.
        InnerHeight = m_labels("multiples1").Height + m_labels("multiples2").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        'return the width of the solution for horizontal layout
        Return m_labels("solution").Width
    End Function

    Public Sub CreateExpandedLines()
        m_expandedLines1.Clear()
        m_expandedLines2.Clear()
        ' Integer division counts how many solution-height rows fit in the multiples label, and
        ' the loop from 0 adds one more line. For example, a solution height of 19 gives
        ' lineHeight 20, and a multiples1 height of 45 gives 45 \ 20 = 2, so three lines. A zero
        ' height still yields one line.
        Dim lineHeight As Integer = m_labels("solution").Height + 1
        Dim lineCount As Integer = m_labels("multiples1").Height \ lineHeight
        Dim newXLine As XLine

        For i = 0 To lineCount
            newXLine = New XLine
            ' The lines start in value1's color; SetAnswerLineOptions later overwrites it.
            newXLine.Color = m_labels("value1").Color
            m_expandedLines1.Add(newXLine)
        Next
        lineCount = m_labels("multiples2").Height \ lineHeight
        For i = 0 To lineCount
            newXLine = New XLine
            newXLine.Color = m_labels("value1").Color
            m_expandedLines2.Add(newXLine)
        Next
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        Dim position As Integer

        MyBase.SetLocationLeft(left, columnWidth)

        ' The position is the right edge of the values column, and subtracting each width
        ' right-aligns the two values against it.
        position = left + ExerciseNumberingAreaWidth + 4 + MaxValuesWidth
        m_labels("value1").Left = position - m_labels("value1").Width
        m_labels("value2").Left = position - m_labels("value2").Width

        position += 15
        m_labels("multiples1").Left = position
        m_labels("multiples2").Left = position
        ' The solution column starts after the widest multiples label plus the same 15 px gap used
        ' in CalculateInnerWidthHorizontal.
        position = position + MaxMultiplesWidth + 15
        m_labels("solution").Left = position
        ' The answer line spans MaxSolutionWidth from the solution label's left edge.
        m_lines("solution").X1 = m_labels("solution").Left
        m_lines("solution").X2 = m_labels("solution").Left + MaxSolutionWidth

        For Each l In m_expandedLines1
            l.X1 = m_labels("multiples1").Left
            l.X2 = m_labels("multiples1").Left + MaxMultiplesWidth
        Next

        For Each l In m_expandedLines2
            l.X1 = m_labels("multiples2").Left
            l.X2 = m_labels("multiples2").Left + MaxMultiplesWidth
        Next
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        Dim lineHeight As Integer
        Dim workingTop As Integer

        MyBase.SetLocationTop(top)

        m_labels("value1").Top = top
        ' The second value and its multiples start below multiples1's height, so each value sits
        ' beside its own row of multiples.
        m_labels("value2").Top = top + m_labels("multiples1").Height
        m_labels("multiples1").Top = top
        m_labels("multiples2").Top = top + m_labels("multiples1").Height
        m_labels("solution").Top = top
        ' The line lies on the bottom edge of the solution label.
        m_lines("solution").Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_lines("solution").Y2 = m_labels("solution").Top + m_labels("solution").Height

        ' The spacing is 95% of the solution height, not the height + 1 used to count lines. For
        ' example, a height of 20 gives 19, so with top 100 the lines fall at 119, 138 and so on.
        ' workingTop is not reset, so the second set continues below the first.
        lineHeight = CInt(m_labels("solution").Height * 0.95)
        workingTop = top + lineHeight
        For Each l In m_expandedLines1
            l.Y1 = workingTop
            l.Y2 = workingTop
            workingTop += lineHeight
        Next

        For Each l In m_expandedLines2
            l.Y1 = workingTop
            l.Y2 = workingTop
            workingTop += lineHeight
        Next
    End Sub

    ''' <summary>
    ''' The value labels keep their plain color; only the three answer labels change.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        m_labels("solution").Color = keyColor
        m_labels("multiples1").Color = keyColor
        m_labels("multiples2").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' The Using block disposes the editor on every exit, including both Return statements.
        Using myEditor As TwoNumberEditor = New TwoNumberEditor()

        myEditor.GroupBox1.Text = ExerciseNumber.Text
        myEditor.TextBox1.Text = m_valueSet.Value1
        myEditor.TextBox2.Text = m_valueSet.Value2

        If (myEditor.ShowDialog = DialogResult.OK) Then
            ' An empty box leaves that value unchanged, while non-numeric text makes CInt throw.
            ' The solution is recomputed before True reports that the values were accepted.
            If (myEditor.TextBox1.Text <> String.Empty) Then m_valueSet.Value1 = CInt(myEditor.TextBox1.Text)
            If (myEditor.TextBox2.Text <> String.Empty) Then m_valueSet.Value2 = CInt(myEditor.TextBox2.Text)
            m_valueSet.CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
        'multiples1, multiples2 and solution are AnswerLines
        m_lines("solution").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("solution").Color = answerLineOptions.MyAnswerLineColor
        m_lines("solution").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("solution").Width = answerLineOptions.MyAnswerLineWidth

        ' The expanded lines take the same answer-line options as the solution line.
        For Each l As XLine In m_expandedLines1
            l.Visible = answerLineOptions.MyAnswerLineVisibility
            l.Color = answerLineOptions.MyAnswerLineColor
            l.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            l.Width = answerLineOptions.MyAnswerLineWidth
        Next

        For Each l As XLine In m_expandedLines2
            l.Visible = answerLineOptions.MyAnswerLineVisibility
            l.Color = answerLineOptions.MyAnswerLineColor
            l.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            l.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    ''' <summary>
    ''' Shifts the base exercise and every label and line by the same amount, so no relative offsets
    ''' change.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each myLabel In m_labels
            myLabel.Left = myLabel.Left + leftAdjustment
        Next
        For Each myLine In m_lines
            myLine.X1 = myLine.X1 + leftAdjustment
            myLine.X2 = myLine.X2 + leftAdjustment
        Next

        For Each myLine In m_expandedLines1
            myLine.X1 = myLine.X1 + leftAdjustment
            myLine.X2 = myLine.X2 + leftAdjustment
        Next

        For Each myLine In m_expandedLines2
            myLine.X1 = myLine.X1 + leftAdjustment
            myLine.X2 = myLine.X2 + leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each myLabel In m_labels
            myLabel.Top = myLabel.Top + topAdjustment
        Next
        For Each myLine In m_lines
            myLine.Y1 = myLine.Y1 + topAdjustment
            myLine.Y2 = myLine.Y2 + topAdjustment
        Next

        For Each myLine In m_expandedLines1
            myLine.Y1 = myLine.Y1 + topAdjustment
            myLine.Y2 = myLine.Y2 + topAdjustment
        Next

        For Each myLine In m_expandedLines2
            myLine.Y1 = myLine.Y1 + topAdjustment
            myLine.Y2 = myLine.Y2 + topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the field references, so each collection, the value set and the
        ' exercise number are replaced with the result of their own Clone.
        Dim myClone As LowestCommonMultipleExercise = CType(MemberwiseClone(), LowestCommonMultipleExercise)
        myClone.m_labels = CType(m_labels.Clone, XLabelCollection)
        myClone.m_lines = CType(m_lines.Clone, XLineCollection)
        myClone.m_expandedLines1 = CType(m_expandedLines1.Clone, XLineCollection)
        myClone.m_expandedLines2 = CType(m_expandedLines2.Clone, XLineCollection)
        myClone.m_valueSet = CType(m_valueSet.Clone, LowestCommonMultipleValueSet)
        myClone.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return myClone
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

        ' The exercise number and the two value labels are always drawn, but the three answer
        ' labels are drawn only when drawKey is set.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        'draw labels

        For Each myLabel In m_labels
            Select Case myLabel.Key
                Case "multiples1", "multiples2", "solution"
                    'only draw the below in the key
                    If drawKey Then myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Case Else
                    myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End Select
        Next

        'lines
        For Each myLine In m_lines
            If myLine.Visible Then
                myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
        For Each myLine In m_expandedLines1
            If myLine.Visible Then
                myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
        For Each myLine In m_expandedLines2
            If myLine.Visible Then
                myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
