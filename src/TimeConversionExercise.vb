' Builds, positions and draws one horizontal time conversion exercise, made of question,
' equivalence, answer and unit-abbreviation labels plus an underline, with its text taken from a
' TimeConversionValueSet. Calls are expected in this order: CreateStructure builds the keyed
' pieces, RefreshStructureFormat fills and measures them, CalculateDimensions sums their sizes,
' and SetLocationLeft and SetLocationTop place them. Edit opens TimeConversionEditor to change the
' original value and recompute the solution. Clone copies the value set and collections, so copies
' do not share them with the source.
Imports ZallaLor.MathResourceStudio6.Components

Public Class TimeConversionExercise
    Inherits Items.Exercise

    'Private Members Exercises
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private _valueSet As New TimeConversionValueSet
    Friend Property ValueSet As TimeConversionValueSet
        Get
            Return _valueSet
        End Get
        Set(value As TimeConversionValueSet)
            _valueSet = value
        End Set
    End Property

    'Public Methods Exercise
    Public Sub New(valueSet As TimeConversionValueSet)
        Me.ValueSet = valueSet
    End Sub
    ''' <summary>
    ''' Insertion order is the drawing order, because SetLocationLeft walks the collection in
    ''' sequence. Answer comes before symbol, and symbol is then pinned to the column's right edge.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        'Note: The left-to-right order here is fixed.
        _labels.Clear()
        _lines.Clear()

        Dim label1 As New XLabel
        label1.Alignment = StringAlignment.Far
        _labels.Add(label1, "question")

        Dim label2 As New XLabel
        label2.Alignment = StringAlignment.Far
        _labels.Add(label2, "equals")

        Dim label3 As New XLabel
        label3.Alignment = StringAlignment.Far
        _labels.Add(label3, "answer")

        Dim label4 As New XLabel
        label4.Alignment = StringAlignment.Far
        _labels.Add(label4, "symbol")

        Dim line1 As New XLine
        _lines.Add(line1, "answerLine")
    End Sub
    Public Sub RefreshStructureFormat(font As System.Drawing.Font, color As System.Drawing.Color, keyColor As System.Drawing.Color)
        ' A missing font falls back to a 12-point sans-serif font.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color
        For Each label As XLabel In _labels
            Select Case label.Key
                Case "question"
                    label.Text = Me.ValueSet.FormattedQuestion
                    label.Font = font
                    label.CalculateDimensions()
                    label.Color = color
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "symbol"
                    label.Text = Me.ValueSet.ConvertedAbbreviation
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "answer"
                    label.Text = Me.ValueSet.FormattedSolution
                    label.Font = font
                    ' Only the answer uses keyColor, which is the label ApplyKeyColorChange later
                    ' recolors.
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next
        For Each line As XLine In _lines
            line.Color = color
        Next
    End Sub
    Public Overrides Sub CalculateDimensions()
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub
    Private Sub CalculateInnerWidthHorizontal()
        'For a horizontal-style exercise.

        Dim myInnerWidth As Integer = 0
        ' Each label adds its width plus a 2-pixel gap, and one more gap closes the row. For
        ' example, widths 60, 10, 40 and 20 give 60+2+10+2+40+2+20+2+2 = 140.
        For x As Integer = 0 To _labels.Count - 1
            myInnerWidth += _labels(x).Width
            myInnerWidth += 2
        Next
        myInnerWidth += 2

        Me.InnerWidth = myInnerWidth
        Me.OuterWidth = myInnerWidth + Me.ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        'For a horizontal-style exercise.
        Me.InnerHeight = _labels("question").Height
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width + _labels("symbol").Width
    End Function
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Labels start after the numbering area and step right with the same 2-pixel gaps used for
        ' the width.
        Dim x As Integer = left + Me.ExerciseNumberingAreaWidth
        For Each label As XLabel In _labels
            label.Left = x
            x += label.Width + 2
        Next
        'Ensure that the order remains as expected
        _labels("symbol").Left = left + columnWidth - _labels("symbol").Width
        _lines("answerLine").X1 = _labels("answer").Left
        ' The line runs from the answer's left edge to the column edge, so it spans the symbol as
        ' well.
        _lines("answerLine").X2 = left + columnWidth
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For Each label As XLabel In _labels
            label.Top = Me.Top
        Next
        ' Y1 and Y2 are equal, so the line is horizontal along the answer label's bottom edge.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub
    Public Overrides Sub ApplyKeyColorChange(keyColor As System.Drawing.Color)
        _labels("answer").Color = keyColor
    End Sub
    Public Overrides Function Edit() As Boolean
        Using editor As New TimeConversionEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        ' CStr and CDec both use the current culture, matching the editor's Decimal.TryParse
        ' check.
        editor.TextBox1.Text = CStr(Me.ValueSet.OriginalValue)
        Dim result As Windows.Forms.DialogResult = editor.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then
            ' An OK close has already passed IsValidEdit, so this empty-text check only guards the
            ' CDec call.
            If editor.TextBox1.Text <> String.Empty Then
                Me.ValueSet.OriginalValue = CDec(editor.TextBox1.Text)
                ' The solution is recomputed here, but the label text changes only when
                ' RefreshStructureFormat runs again.
                Me.ValueSet.CalculateSolution()
                Return True
            End If
        End If
        Return False
        End Using
    End Function
    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.FormattedSolution
    End Function
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As ZallaLor.MathResourceStudio6.Properties.Common.AnswerLineProperties)
        For Each line As XLine In _lines
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next
        For Each line As XLine In _lines
            ' Labels and line endpoints shift by the same amount, so the underline stays under the
            ' answer.
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next
        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub
    Public Overrides Function Clone() As Object
        ' MemberwiseClone would leave the value set, collections and number label shared, so each
        ' one is replaced with its own clone.
        Dim exercise As TimeConversionExercise = CType(Me.MemberwiseClone, TimeConversionExercise)
        exercise.ValueSet = CType(Me.ValueSet.Clone(), TimeConversionValueSet)
        exercise._labels = CType(_labels.Clone, XLabelCollection)
        exercise._lines = CType(_lines.Clone, XLineCollection)
        exercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return exercise
    End Function
    Public Overrides Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        'In all cases:
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'Labels (question, equals, answer, symbol):
        For Each label As XLabel In _labels
            If label.Key = "answer" Then
                ' The answer appears only when drawing the key. The underline is still drawn,
                ' leaving a blank to fill in.
                If drawKey = True Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        For Each item As XLine In _lines
            ' Visibility comes from SetAnswerLineOptions.
            If item.Visible = True Then
                item.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub
    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
