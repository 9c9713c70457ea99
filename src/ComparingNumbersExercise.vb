' Lays out one comparison exercise as three labels in a row (first value, answer sign and second
' value), with a line under the answer. CreateStructure builds the labels and line, and
' RefreshStructureFormat fills in text and fonts and measures each label. CalculateDimensions then
' sums those sizes, and SetLocationLeft and SetLocationTop place everything, so the calls must run
' in that order. The numbers and the sign come from a ComparingNumbersValueSet, which Edit updates
' through the editor dialog.
Imports ZallaLor.MathResourceStudio6.Components
Imports System.Xml

Public Class ComparingNumbersExercise
    Inherits GeneralExercise

#Region "Private Variables"
    Private _valueSet As New ComparingNumbersValueSet
#End Region

#Region "Constructor"
    Public Sub New(ByVal valueSet As ComparingNumbersValueSet)
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region "Public Properties"
    Friend Property ValueSet() As ComparingNumbersValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As ComparingNumbersValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

#Region "Public Sub Routines"

    Public Overrides Sub CalculateSolution()

    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first lets the structure be rebuilt without duplicate keys.
        Labels.Clear()
        Lines.Clear()

        ' Labels are added left to right in reading order, and SetLocationLeft walks the
        ' collection in this same order.
        Dim label As New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "firstValue")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "secondValue")

        Dim line As New XLine
        Me.Lines.Add(line, "answerLine")

    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        For Each label As XLabel In Me.Labels
            Select Case label.Key
                Case "firstValue"
                    label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(Me.ValueSet.DValue1)
                    label.Font = font
                    label.CalculateDimensions()
                    label.Color = color
                Case "secondValue"
                    label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(Me.ValueSet.DValue2)
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                ' The answer is drawn in keyColor so the sign can be shown apart from the values.
                Case "answer"
                    label.Text = Me.ValueSet.Comparison
                    label.Font = font
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next
        For Each line As XLine In Me.Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Each label adds its width plus a 2-pixel gap, so widths 30, 10 and 30 give an inner width of
    ''' 76. The outer width also adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim tempWidth As Integer = 0
        For i As Integer = 0 To Me.Labels.Count - 1
            tempWidth += Me.Labels(i).Width
            tempWidth += 2
        Next
        Me.InnerWidth = tempWidth
        Me.OuterWidth = tempWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim contentHeight As Integer = 0
        contentHeight = Me.Labels("answer").Height
        Me.InnerHeight = contentHeight
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Labels start after the numbering area and use the same 2-pixel gap that
        ' CalculateInnerWidthHorizontal counts.
        Dim tempLeft As Integer = left + Me.ExerciseNumberingAreaWidth
        For Each Label As XLabel In Me.Labels
            Label.Left = tempLeft
            tempLeft += Label.Width + 2
        Next

        ' The answer line starts at the answer label, but its length is AnswerLineWidth rather
        ' than the label's width.
        Me.Lines("answerLine").X1 = Me.Labels("answer").Left
        Me.Lines("answerLine").X2 = Me.Labels("answer").Left + Me.AnswerLineWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each Label As XLabel In Me.Labels
            Label.Top = Me.Top
        Next

        ' Both ends sit at the answer label's bottom edge, which makes a horizontal underline.
        Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Labels("answer").Top + Me.Labels("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the answer colour changes; the text and dimensions stay as they are.
        Me.Labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Using editor As New ComparingNumbersEditor

        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        ' The Decimal values are put into the text boxes through implicit string conversion.
        editor.TextBox1.Text = Me.ValueSet.DValue1
        editor.TextBox2.Text = Me.ValueSet.DValue2

        Dim result As DialogResult = editor.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            ' The comparison sign is recomputed so the answer matches the new values. True is
            ' returned only on this path.
            If editor.TextBox1.Text <> String.Empty And editor.TextBox2.Text <> String.Empty Then
                Me.ValueSet.DValue1 = editor.TextBox1.Text
                Me.ValueSet.DValue2 = editor.TextBox2.Text
                Me.ValueSet.CompareValues()
                Return True
            End If
        End If
        Return False
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.ValueSet.Comparison
    End Function

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return writer
    End Function
    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the value set, so it is cloned separately to keep edits of the
        ' copy from changing the original.
        Dim temp As ComparingNumbersExercise = MemberwiseClone()
        temp.ValueSet = Me.ValueSet.Clone
        temp = Clone(temp)
        Return temp
    End Function

#End Region

End Class
