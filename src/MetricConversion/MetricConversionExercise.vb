' Defines one metric-conversion exercise: a value set plus four keyed labels (question, equals,
' answer, symbol) and one answer line. CreateStructure builds the empty items.
' RefreshStructureFormat fills in their text, font and colour and measures them.
' CalculateDimensions, SetLocationLeft and SetLocationTop then read those measured widths and
' heights, so RefreshStructureFormat has to run before them. Edit changes the value through
' MetricConversionEditor and recomputes the solution, and Draw shows the answer label only when
' drawing the key.
#Region " Imports "

Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common

#End Region

Namespace MetricConversion
Public Class MetricConversionExercise
    Inherits Exercise

#Region " Member Fields "

    ''' <summary>
    ''' Labels are looked up by key elsewhere, and SetLocationLeft lays them out in this
    ''' collection's enumeration order.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    ''' <summary>
    ''' Supplies the question and solution text, both unit names and the conversion direction used
    ''' by the labels.
    ''' </summary>
    Private _valueSet As New MetricConversionValueSet

#End Region

#Region " Properties "

    Friend Property ValueSet() As MetricConversionValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As MetricConversionValueSet)
            _valueSet = value
        End Set
    End Property

#End Region

#Region " New "

    Public Sub New(ByVal valueSet As MetricConversionValueSet)
        Me.ValueSet = valueSet
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' The keys added here ("question", "equals", "answer", "symbol", "answerLine") are the ones
    ''' later methods index by, so renaming one breaks those lookups.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        ' Routine is called by Exercises after it clears its internal containers.
        _labels.Clear()
        _lines.Clear()

        ' Answer is set after submethod is called.
        Dim xLabel As New XLabel
        xLabel.Alignment = StringAlignment.Far
        _labels.Add(xLabel, "question")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        _labels.Add(xLabel, "equals")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        _labels.Add(xLabel, "answer")

        xLabel = New XLabel
        xLabel.Alignment = StringAlignment.Far
        _labels.Add(xLabel, "symbol")

        Dim xLine As New XLine
        _lines.Add(xLine, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(font As Font,
                                      color As Color,
                                      keyColor As Color)

        ' A missing font falls back to a 12-point sans-serif font so the labels can still be
        ' measured.
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If
        Me.Color = color

        ' Labels
        For Each xLabel As XLabel In _labels
            ' Every label but the answer gets the normal colour; the answer uses keyColor so
            ' ApplyKeyColorChange can later recolour it alone.
            Select Case xLabel.Key
                Case "question"
                    xLabel.Text = ValueSet.FormattedQuestion
                    xLabel.Font = font
                    xLabel.CalculateDimensions()
                    xLabel.Color = color
                Case "equals"
                    xLabel.Text = My.Resources.SymbolEquivalent
                    xLabel.Font = font
                    xLabel.Color = color
                    xLabel.CalculateDimensions()
                Case "symbol"
                    ' The symbol label shows the target unit: the US unit for MetricToUs, and the
                    ' metric unit for any other direction.
                    If ValueSet.ConversionDirection = ConversionDirectionEnumeration.MetricToUs Then
                        xLabel.Text = ValueSet.UnitUS
                    Else
                        xLabel.Text = ValueSet.UnitMetric
                    End If
                    xLabel.Font = font
                    xLabel.Color = color
                    xLabel.CalculateDimensions()
                Case "answer"
                    ' The text is copied from ValueSet now, so later changes to the value set
                    ' appear only after this method runs again.
                    xLabel.Text = ValueSet.FormattedSolution
                    xLabel.Font = font
                    xLabel.Color = keyColor
                    xLabel.CalculateDimensions()
            End Select
        Next

        ' Lines
        For Each xLine As XLine In _lines
            xLine.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Used only in placing the exercise in the document.
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()

        ' Each label adds its width plus a 2-unit gap, then 2 more are added. For example, widths
        ' 40, 10, 30 and 15 give 40+2+10+2+30+2+15+2+2 = 105.
        Dim width As Integer = 0
        For j As Integer = 0 To _labels.Count - 1
            width += _labels(j).Width
            width += 2
        Next
        width += 2
        InnerWidth = width

        ' The outer width also reserves room for the exercise number.
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        ' Only the question label's height is used; RefreshStructureFormat gives every label the
        ' same font.
        InnerHeight = _labels("question").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer

        Return _labels("answer").Width + _labels("symbol").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer,
                                         ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Labels
        Dim adjustedLeft As Integer = left + ExerciseNumberingAreaWidth
        For Each xLabel As XLabel In _labels
            xLabel.Left = adjustedLeft
            adjustedLeft += xLabel.Width + 2
        Next
        ' The symbol label is then moved flush to the column's right edge. For example, left 100,
        ' columnWidth 300 and symbol width 20 give a left of 380.
        _labels("symbol").Left = left + columnWidth - _labels("symbol").Width

        ' Lines
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        ' Labels
        For Each xLabel As XLabel In _labels
            ' All labels share the exercise's top, which the base call just set.
            xLabel.Top = Me.Top
        Next

        ' Lines
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        _labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' Called to edit the exercise.

        ' Preset values in the editor.
        Using editor As New MetricConversionEditor
        ' The editor's group box shows this exercise's number as its title.
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = CStr(ValueSet.ValueConvert)

        ' The editor's FormClosing handler rejects OK until the text is a non-negative decimal.
        Dim result As DialogResult = editor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                ValueSet.ValueConvert = CDec(editor.TextBox1.Text)
                ' The labels keep their old text until RefreshStructureFormat runs again.
                ValueSet.CalculateSolution()
                ' True tells the caller the exercise changed; any other path returns False.
                Return True
            End If
            Return False
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String

        Return ValueSet.FormattedSolution
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        ' Proposed for removal from the XLine class.

        For Each line As XLine In _lines
            ' The same options are applied to every line in the collection.
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Labels and line ends move by the same amount as the base position, so the layout keeps
        ' its shape.
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each xLabel As XLabel In _labels
            xLabel.Left += leftAdjustment
        Next

        For Each xLine As XLine In _lines
            xLine.X1 += leftAdjustment
            xLine.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' Same as AdjustLocationLeft, but on the vertical axis.
        MyBase.AdjustLocationTop(topAdjustment)

        For Each xLabel As XLabel In _labels
            xLabel.Top += topAdjustment
        Next

        For Each xLine As XLine In _lines
            xLine.Y1 += topAdjustment
            xLine.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object

        ' Clone the exercise.
        Dim exercise As MetricConversionExercise = DirectCast(Me.MemberwiseClone(), MetricConversionExercise)

        ' XRM-specific items.
        exercise.ValueSet = CType(Me.ValueSet.Clone, MetricConversionValueSet)

        exercise._labels = CType(_labels.Clone, XLabelCollection)
        exercise._lines = CType(_lines.Clone, XLineCollection)

        exercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

        Return exercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics,
                              ByVal offsetLeft As Integer,
                              ByVal offsetTop As Integer,
                              ByVal zoom As Single,
                              ByVal myStringFormat As System.Drawing.StringFormat,
                              ByVal drawKey As Boolean,
                              ByVal toPrinter As Boolean)
        ' If drawKey, then this method is being called with the intent to 
        ' draw the answer key. If so, then draw the exercise number (ExerciseNumber)
        ' and the exercise's labels and lines as normal.

        ' I'm somewhat baffled by the need to draw the exercise number at all,
        ' unless exercise numbers are toggleable.

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' Labels
        For Each xLabel As XLabel In _labels
            ' Only draw the answer if requested.
            If xLabel.Key = "answer" Then
                ' The answer is drawn only for the answer key, so the student copy shows a blank
                ' line.
                If drawKey Then
                    xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        ' Lines
        For Each xLine As XLine In _lines
            ' Visibility comes from SetAnswerLineOptions; hidden lines are skipped entirely.
            If xLine.Visible Then
                xLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

#Region " New Methods "

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

#End Region

End Class
End Namespace
