' Lays out, sizes, edits and draws a circle exercise: a circle labelled with a radius or diameter
' value, with one or two answer labels beneath it, each over an answer line. The value set
' supplies the displayed value and solution strings. CreateStructure must run first, because it
' builds the circle and the keyed labels and lines that every later method looks up.
' RefreshStructureFormat then fills texts and measures labels, CalculateDimensions uses those
' heights, and SetLocationLeft/SetLocationTop place the parts. The Adjust methods shift that
' placement by an offset.
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items

Public Class CirclesExercise
    Inherits Exercise

    ''' <summary>
    ''' Answer labels are looked up by the keys "answer1" and "answer2" given in CreateStructure;
    ''' the answer lines use "answerLine1" and "answerLine2".
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection

    Private m_circle As Circle
    ''' <summary>
    ''' Values that provide the data with which the circle is drawn and solution is created.
    ''' </summary>
    Dim m_valueSet As New CirclesValueSet

    Sub New()
        Return
    End Sub

    ''' <summary>
    ''' Stores the caller's value set reference itself, so later edits through Edit change that same
    ''' object.
    ''' </summary>
    Sub New(ByVal valueSet As CirclesValueSet)
        Me.m_valueSet = valueSet

    End Sub


    ''' <summary>
    ''' Clearing both collections first lets this run again without a duplicate key for the same
    ''' four items.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_labels.Clear()
        m_lines.Clear()
        m_circle = New Circle

        Dim label1 As New XLabel
        label1.Alignment = StringAlignment.Near
        Me.m_labels.Add(label1, "answer1")

        label1 = New XLabel
        label1.Alignment = StringAlignment.Near
        m_labels.Add(label1, "answer2")

        Dim line1 As New XLine
        m_lines.Add(line1, "answerLine1")

        line1 = New XLine
        m_lines.Add(line1, "answerLine2")
    End Sub

    ''' <summary>
    ''' Only the task cases listed set label texts and answerLine2's Active flag; any other task
    ''' value leaves them as they were. Both labels are measured even when answer2 is empty, because
    ''' their heights feed the height and top layout.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal circleSize As Integer)

        m_circle.Height = circleSize
        m_circle.Width = circleSize
        m_circle.DisplayedValue = m_valueSet.DisplayedValue
        ' The circle shows the formatted value followed by the unit, separated by a space.
        m_circle.Value = m_valueSet.DisplayValue & " " & m_valueSet.MeasurementUnit
        m_circle.Font = font
        m_circle.Color = color

        Select Case m_valueSet.Task
            Case CirclesTaskEnumeration.Circumference
                m_labels.Item("answer1").Text = m_valueSet.SolutionCircumference
                m_labels.Item("answer2").Text = String.Empty
                ' answerLine2 is kept but deactivated, and Draw skips inactive lines.
                m_lines.Item("answerLine2").Active = False

            Case CirclesTaskEnumeration.Area
                m_labels.Item("answer1").Text = m_valueSet.SolutionArea
                m_labels.Item("answer2").Text = String.Empty
                m_lines.Item("answerLine2").Active = False

            Case CirclesTaskEnumeration.CircumferenceAndArea
                m_labels.Item("answer1").Text = m_valueSet.SolutionCircumference
                m_labels.Item("answer2").Text = m_valueSet.SolutionArea
                m_lines.Item("answerLine2").Active = True
        End Select

        m_labels.Item("answer1").Font = font
        m_labels.Item("answer1").Color = keyColor
        m_labels.Item("answer1").CalculateDimensions()

        m_labels.Item("answer2").Font = font
        m_labels.Item("answer2").Color = keyColor
        m_labels.Item("answer2").CalculateDimensions()

        m_lines.Item("answerLine1").Color = color
        m_lines.Item("answerLine2").Color = color

    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim calculatedInnerWidth As Integer

        ' The inner width is just the circle width; with a 100-wide circle and a 30-wide numbering
        ' area, InnerWidth is 100 and OuterWidth is 130.
        calculatedInnerWidth += m_circle.Width

        Me.InnerWidth = calculatedInnerWidth

        Dim calculatedOuterWidth As Integer = calculatedInnerWidth + Me.ExerciseNumberingAreaWidth

        Me.OuterWidth = calculatedOuterWidth

    End Sub

    ''' <summary>
    ''' The line Width (its stroke thickness) is counted as vertical space. With circle 100, label
    ''' heights 20 and line width 1, the result is 100+2+20+1+20+1=144 for both tasks, and 123
    ''' otherwise; this matches the tops set in SetLocationTop.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        If Me.m_valueSet.Task = CirclesTaskEnumeration.CircumferenceAndArea Then
            Me.InnerHeight = m_circle.Height + 2 + Me.m_labels.Item("answer1").Height + Me.m_lines.Item("answerLine1").Width + m_labels.Item("answer2").Height + m_lines.Item("answerLine2").Width
        Else
            Me.InnerHeight = m_circle.Height + 2 + Me.m_labels.Item("answer1").Height + Me.m_lines.Item("answerLine1").Width
        End If

    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' When the widths are equal, answer2's width is returned, which is the same value.
        If m_labels.Item("answer1").Width > m_labels.Item("answer2").Width Then
            Return m_labels.Item("answer1").Width
        Else
            Return m_labels.Item("answer2").Width
        End If

    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        m_circle.Left = left + Me.ExerciseNumberingAreaWidth

        m_labels.Item("answer1").Left = left + Me.ExerciseNumberingAreaWidth
        m_labels.Item("answer2").Left = left + Me.ExerciseNumberingAreaWidth

        ' Each answer line starts at its label's left edge and is as long as the circle is wide.
        m_lines.Item("answerLine1").X1 = m_labels.Item("answer1").Left
        m_lines.Item("answerLine1").X2 = m_labels.Item("answer1").Left + m_circle.Width

        m_lines.Item("answerLine2").X1 = m_labels.Item("answer2").Left
        m_lines.Item("answerLine2").X2 = m_labels.Item("answer2").Left + m_circle.Width

    End Sub

    ''' <summary>
    ''' Uses label heights measured in RefreshStructureFormat. For top t in the 144 example, answer1
    ''' sits at t+102, line1 at y t+122, answer2 at t+123 and line2 at y t+143.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        m_circle.Top = top

        m_labels.Item("answer1").Top = top + m_circle.Height + 2
        m_lines("answerLine1").Y1 = m_labels.Item("answer1").Top + m_labels.Item("answer1").Height
        m_lines("answerLine1").Y2 = m_labels.Item("answer1").Top + m_labels.Item("answer1").Height

        ' answer2 starts below line1's thickness, so the two answers do not overlap the first
        ' line.
        m_labels.Item("answer2").Top = m_labels.Item("answer1").Top + m_labels.Item("answer1").Height + m_lines.Item("answerLine1").Width
        m_lines("answerLine2").Y1 = m_labels.Item("answer2").Top + m_labels.Item("answer2").Height
        m_lines("answerLine2").Y2 = m_labels.Item("answer2").Top + m_labels.Item("answer2").Height

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_labels("answer1").Color = keyColor
        m_labels("answer2").Color = keyColor
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog ends with OK and the box is not empty. The radius then
    ''' changes, and the solution and display strings are recomputed in that order. Text that CDec
    ''' cannot convert raises an exception out of this method.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using sCirclesEditor As New CirclesEditor
        sCirclesEditor.GroupBox1.Text = Me.ExerciseNumber.Text

        sCirclesEditor.TextBox1.Text = m_valueSet.Radius

        Dim myDialogResult As DialogResult = sCirclesEditor.ShowDialog

        If myDialogResult = DialogResult.OK Then
            If sCirclesEditor.TextBox1.Text <> String.Empty Then

                m_valueSet.Radius = CDec(sCirclesEditor.TextBox1.Text.Trim())
                m_valueSet.CalculateSolution()
                m_valueSet.SetDisplayValue()

                Return True

            End If

        End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Joins both solutions with a space for the combined task; a task outside the three cases
    ''' gives an empty string.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Dim returnString As String = String.Empty

        Select Case m_valueSet.Task
            Case CirclesTaskEnumeration.Circumference
                returnString = m_valueSet.SolutionCircumference

            Case CirclesTaskEnumeration.Area
                returnString = m_valueSet.SolutionArea

            Case CirclesTaskEnumeration.CircumferenceAndArea
                returnString = m_valueSet.SolutionCircumference & " " & m_valueSet.SolutionArea

        End Select

        Return returnString

    End Function

    ''' <summary>
    ''' Line Width feeds InnerHeight and answer2's top. Dimensions and tops computed before this
    ''' call keep the old width until they are recomputed.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        m_lines.Item("answerLine1").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines.Item("answerLine1").Color = answerLineOptions.MyAnswerLineColor
        m_lines.Item("answerLine1").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines.Item("answerLine1").Width = answerLineOptions.MyAnswerLineWidth

        m_lines.Item("answerLine2").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines.Item("answerLine2").Color = answerLineOptions.MyAnswerLineColor
        m_lines.Item("answerLine2").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines.Item("answerLine2").Width = answerLineOptions.MyAnswerLineWidth

    End Sub

    ''' <summary>
    ''' Shifts every part by the same amount, so the relative layout from SetLocationLeft is kept
    ''' without recomputing it.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        For Each line As XLine In m_lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

        m_circle.Left += leftAdjustment

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In m_lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

        m_circle.Top += topAdjustment

    End Sub

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies references. The value set, circle, collections and exercise
        ' number are then replaced with the results of their own Clone calls, so the copy does not
        ' hold the original's references to them.
        Dim newItem As CirclesExercise = MyBase.MemberwiseClone()

        newItem.m_valueSet = m_valueSet.Clone()

        newItem.m_circle = m_circle.Clone()
        newItem.m_labels = m_labels.Clone()
        newItem.m_lines = m_lines.Clone()

        newItem.ExerciseNumber = Me.ExerciseNumber.Clone

        Return newItem

    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        m_circle.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat)

        ' The answer labels appear only when drawKey is True, so the same exercise draws either
        ' with or without its answers; any label with another key would always be drawn.
        For Each label As XLabel In m_labels
            If label.Key = "answer1" Or label.Key = "answer2" Then
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        For Each line As XLine In m_lines
            ' A line needs both Visible (from answer line options) and Active (from the task) to
            ' be drawn.
            If line.Visible = True And line.Active = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#Region " IDisposable Support "

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposedValue makes repeated calls dispose the circle at most once, and only for a
            ' disposing call.
            If Not Me.disposedValue Then
                If disposing Then
                    m_circle.Dispose()
                End If
            End If
            Me.disposedValue = True
        Finally
            ' Runs in Finally, so the base class is disposed even if disposing the circle throws.
            MyBase.Dispose(disposing)
        End Try

    End Sub


#End Region


End Class
