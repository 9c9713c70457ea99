' Lays out and draws an angle exercise: an Angle shape with an answer label and an answer line
' stacked beneath it, all built from an AnglesValueSet. CreateStructure must run first, since it
' creates the Angle and the items keyed "answer" and "answerLine" that every later method looks
' up. RefreshStructureFormat then sizes the shape and measures the label, and CalculateDimensions
' and the SetLocation methods use those sizes. Edit changes the sweep through a dialog, and Draw
' shows the answer label only when the key is requested.
Imports System.Drawing
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components

Public Class AnglesExercise
    Inherits Items.Exercise

#Region "  Class Level Variables  "
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
#End Region

#Region "  Class Functions  "
    Private Angle As Angle
    Private ValueSet As New AnglesValueSet

    Public Sub New()

    End Sub
    Public Sub New(ByVal valueSet As AnglesValueSet)
        Me.ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' Clearing first lets the structure be rebuilt without duplicate keys; the Angle takes its
    ''' base and sweep from the current value set.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        _lines.Clear()

        Angle = New Angle(ValueSet.AngleBase, ValueSet.AngleSweep)

        Dim xLabel As XLabel

        xLabel = New XLabel()
        xLabel.Alignment = StringAlignment.Near
        Me._labels.Add(xLabel, "answer")

        Dim xLine = New XLine()
        Me._lines.Add(xLine, "answerLine")
    End Sub
    ''' <summary>
    ''' The angle is made square at angleSize. The label's text and font must be set before its
    ''' CalculateDimensions call, because its measured Width and Height feed the height and layout
    ''' calculations below.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color,
                                      ByVal angleSize As Integer)
        Angle.Height = angleSize
        Angle.Width = angleSize

        ' Answers 
        Me._labels("answer").Text = ValueSet.Solution
        Me._labels("answer").Font = font
        Me._labels("answer").Color = keyColor
        Me._labels("answer").CalculateDimensions()

        Angle.Color = color

        Me._lines("answerLine").Color = color
    End Sub
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    Private Sub CalculateInnerWidthHorizontal()
        Dim innerWidth As Integer

        innerWidth += Angle.Width

        Me.InnerWidth = innerWidth
        Me.OuterWidth = innerWidth + Me.ExerciseNumberingAreaWidth
    End Sub
    ''' <summary>
    ''' Height stacks the angle, a 2-unit gap, the answer label and the answer line thickness; for
    ''' angleSize 160, a label 20 high and a line width of 1, this gives 183. The gap matches the
    ''' one used in SetLocationTop.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = Angle.Height + 2 + Me._labels("answer").Height + Me._lines("answerLine").Width
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Me._labels("answer").Width
    End Function

    ''' <summary>
    ''' The angle and the label share a left edge just past the numbering area, and the answer line
    ''' spans the angle's width starting from that edge.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Angle.Left = left + Me.ExerciseNumberingAreaWidth
        Me._labels("answer").Left = left + Me.ExerciseNumberingAreaWidth
        Me._lines("answerLine").X1 = Me._labels("answer").Left
        Me._lines("answerLine").X2 = Me._labels("answer").Left + Angle.Width
    End Sub
    ''' <summary>
    ''' The label sits 2 units below the angle, and the answer line runs along the label's bottom
    ''' edge, so changing the gap here also means changing CalculateInnerHeightHorizontal.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Angle.Top = top
        Me._labels("answer").Top = top + Angle.Height + 2
        Me._lines("answerLine").Y1 = Me._labels("answer").Top + Me._labels("answer").Height
        Me._lines("answerLine").Y2 = Me._labels("answer").Top + Me._labels("answer").Height

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me._labels("answer").Color = keyColor
    End Sub
    ''' <summary>
    ''' Returns True only when the dialog is confirmed with non-empty text. The text is converted to
    ''' the new sweep, the solution is recalculated and the Angle takes the new sweep, while the
    ''' base angle is kept. The answer label shows the new solution only after
    ''' RefreshStructureFormat runs again.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using angleEditor As New AnglesEditor

        angleEditor.GroupBox1.Text = ExerciseNumber.Text
        angleEditor.TextBox1.Text = ValueSet.AngleSweep

        Dim result As DialogResult = angleEditor.ShowDialog

        If result = DialogResult.OK Then
            If angleEditor.TextBox1.Text <> String.Empty Then
                ValueSet.AngleSweep = CType(angleEditor.TextBox1.Text, Integer)
                ValueSet.CalculateSolution()
                Angle.Update(ValueSet.AngleSweep)

                Return True
            End If
        End If
        End Using

        Return False
    End Function
    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Solution
    End Function
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        Me._lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        Me._lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        Me._lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        Me._lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub
    ''' <summary>
    ''' Each label, both ends of each line and the angle all move by the same amount after the base
    ''' adjustment, so their layout relative to one another is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Adjust labels
        Dim xLabel As XLabel
        For Each xLabel In _labels
            xLabel.Left += leftAdjustment
        Next
        Dim xLine As XLine
        For Each xLine In _lines
            xLine.X1 += leftAdjustment
            xLine.X2 += leftAdjustment
        Next

        Me.Angle.Left += leftAdjustment
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        ' Adjust labels
        Dim xLabel As XLabel
        For Each xLabel In _labels
            xLabel.Top += topAdjustment
        Next
        Dim xLine As XLine
        For Each xLine In _lines
            xLine.Y1 += topAdjustment
            xLine.Y2 += topAdjustment
        Next

        Me.Angle.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' The value set, the angle, the label and line collections and the exercise number are each
    ''' cloned, so editing or moving the copy leaves the original untouched.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim myClone As AnglesExercise = DirectCast(MemberwiseClone(), AnglesExercise)

        myClone.ValueSet = DirectCast(ValueSet.Clone(), AnglesValueSet)
        myClone.Angle = DirectCast(Angle.Clone(), Angle)

        'Clone Labels
        myClone._labels = DirectCast(_labels.Clone(), XLabelCollection)
        'Clone Lines
        myClone._lines = DirectCast(_lines.Clone(), XLineCollection)

        'Clone Exercise Number
        myClone.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)

        Return myClone
    End Function

    ''' <summary>
    ''' The answer label is the key, so it is drawn only when drawKey is set; other labels are
    ''' always drawn, and lines are drawn only when visible.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer,
                             ByVal zoom As Single, ByVal myStringFormat As StringFormat, drawKey As Boolean,
                             toPrinter As Boolean)
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Me.Angle.Draw(graphics, zoom, offsetLeft, offsetTop)

        Dim label As XLabel
        For Each label In _labels
            If label.Key = "answer" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

        Next

        Dim line As XLine
        For Each line In _lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
#End Region
End Class
