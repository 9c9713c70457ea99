' Lays out and draws one temperature conversion problem as a single row: the question, an
' equivalence sign, the answer, the unit symbol, and an underline beneath the answer. Label text
' comes from the TemperatureConversionValueSet, and CreateStructure has to run first because every
' later step looks up labels and the line by the keys it assigns. RefreshStructureFormat then sets
' text and sizes, CalculateDimensions totals the row, and SetLocationLeft and SetLocationTop place
' each part, while the Adjust methods only shift parts already placed.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Components
Imports System.Xml
Imports System.Xml.XPath

Namespace Measurement
Public Class TemperatureConversionExercise : Inherits Exercise

#Region " Member Variables "
    ''' <summary>
    ''' Keyed collections filled by CreateStructure; the layout, colour and drawing methods expect
    ''' the question, equals, answer and symbol labels and the answerLine to be present.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    ' the ValueSet used to setup the exercise
    Friend Property ValueSet As New TemperatureConversionValueSet
#End Region

#Region " Constructors "
    Sub New(ByVal valueSet As TemperatureConversionValueSet)
        Me.ValueSet = valueSet
    End Sub
#End Region

#Region " Overridden Methods "
    Public Overrides Sub CreateStructure()
        ' Clearing first lets CreateStructure run again without duplicating keys; SetLocationLeft
        ' walks the labels in the order they are added here to place them left to right.
        _labels.Clear()
        _lines.Clear()

        Dim temp As New XLabel
        temp.Alignment = StringAlignment.Far
        _labels.Add(temp, "question")

        temp = New XLabel
        temp.Alignment = StringAlignment.Far
        _labels.Add(temp, "equals")

        temp = New XLabel
        temp.Alignment = StringAlignment.Far
        _labels.Add(temp, "answer")

        temp = New XLabel
        temp.Alignment = StringAlignment.Far
        _labels.Add(temp, "symbol")

        ' Answer Line 
        Dim tempLine As New XLine
        _lines.Add(tempLine, "answerLine")

    End Sub

    ''' <summary>
    ''' Refreshes the text of the structural components.
    ''' </summary>
    ''' <param name="font">The font being used for text entities on the exercise.</param>
    ''' <param name="color">The color of the text and lines in theexercise.</param>
    ''' <param name="keyColor">The color of key answer text entities in the exercise.</param>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' A missing font falls back to a 12-point sans-serif font so the labels can still be
        ' measured.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color

        Dim question, equals, answer, symbol As XLabel

        For Each label As XLabel In _labels
            Select Case label.Key
                Case "question"
                    question = label
                    question.Text = ValueSet.FormattedQuestion
                    question.Font = font
                    question.CalculateDimensions()
                    question.Color = color
                Case "equals"
                    equals = label
                    equals.Text = My.Resources.SymbolEquivalent
                    equals.Font = font
                    equals.Color = color
                    equals.CalculateDimensions()
                Case "symbol"
                    symbol = label
                    ' Task 0 converts Fahrenheit to Celsius, so the answer's unit is °C; any other
                    ' task value gives °F.
                    If ValueSet.Task = 0 Then
                        symbol.Text = Chr(176) & "C"
                    Else
                        symbol.Text = Chr(176) & "F"
                    End If
                    symbol.Font = font
                    symbol.Color = color
                    symbol.CalculateDimensions()
                Case "answer"
                    answer = label
                    answer.Text = ValueSet.FormattedSolution
                    answer.Font = font
                    ' Only the answer uses keyColor, which is why ApplyKeyColorChange needs to
                    ' recolour just this label.
                    answer.Color = keyColor
                    answer.CalculateDimensions()
            End Select
        Next

        For Each l As XLine In _lines
            l.Color = color
        Next

    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = 0
        ' Each label adds its width plus a 2-pixel gap, and one more gap is added at the end; for
        ' example, widths 50, 10, 40 and 15 give 115 + 8 + 2 = 125.
        For i As Integer = 0 To _labels.Count - 1
            width += _labels.Item(i).Width
            width += 2
        Next
        width += 2
        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Height is taken from the question label alone, since all four labels share the same
        ' font.
        InnerHeight = _labels("question").Height
    End Sub

    ''' <summary>
    ''' Used by ExercisePage to control the space layout of Exercises on a page.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width + _labels("symbol").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Labels are placed one after another from just past the numbering area, with 2-pixel gaps
        ' between them.
        Dim nextLeft As Integer = left + ExerciseNumberingAreaWidth
        For Each l As XLabel In _labels
            l.Left = nextLeft
            nextLeft += l.Width + 2
        Next

        ' The symbol is then right-aligned to the column edge; for example, left 100, column width
        ' 300 and symbol width 15 put it at 385. The underline runs from the answer's left edge to
        ' that column edge, so it also spans the symbol.
        _labels("symbol").Left = left + columnWidth - _labels("symbol").Width
        ' set underline widths
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each l As XLabel In _labels
            l.Top = Me.Top
        Next

        ' Reads the answer's Top, which the loop above has just set, so the underline sits on the
        ' label's bottom edge.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        _labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        ' display the editor for this problem
        Using editor As New TemperatureConversionEditor

        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = CStr(ValueSet.ConversionValue)

        ' Returns True only when the dialog is confirmed with non-empty text; the new value is
        ' then recalculated into the value set, while the labels keep their old text until
        ' RefreshStructureFormat runs again.
        Dim result As DialogResult = editor.ShowDialog

        If result = DialogResult.OK Then
            ' get new value & recalculate exercise
            If (editor.TextBox1.Text <> String.Empty) Then
                ValueSet.ConversionValue = CDec(editor.TextBox1.Text)
                ValueSet.CalculateConversion()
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
        ' The same answer line options are applied to every line in the collection.
        For Each l As XLine In _lines
            l.Visible = answerLineOptions.MyAnswerLineVisibility
            l.Color = answerLineOptions.MyAnswerLineColor
            l.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            l.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        ' Shifts parts that are already placed by a fixed offset instead of laying them out again.
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each l As XLabel In _labels
            l.Left += leftAdjustment
        Next

        For Each l As XLine In _lines
            l.X1 += leftAdjustment
            l.X2 += leftAdjustment
        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each l As XLabel In _labels
            l.Top += topAdjustment
        Next

        For Each l As XLine In _lines
            l.Y1 += topAdjustment
            l.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Returns a deep copy of this exercise.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim temp As TemperatureConversionExercise
        ' MemberwiseClone copies references, so the value set, the collections and the number
        ' label are each replaced by their own clones so that the copy does not share them with
        ' this exercise.
        temp = CType(MyBase.MemberwiseClone(), TemperatureConversionExercise)
        temp.ValueSet = CType(Me.ValueSet.Clone(), TemperatureConversionValueSet)
        temp._labels = CType(_labels.Clone(), XLabelCollection)
        temp._lines = CType(_lines.Clone(), XLineCollection)
        temp.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
        Return temp
    End Function


    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each l As XLabel In _labels
            ' The answer is drawn only when drawKey is set, so a non-key copy shows just the empty
            ' underline.
            If l.Key = "answer" Then
                If drawKey Then l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        For Each l As XLine In _lines
            ' Lines hidden by SetAnswerLineOptions are skipped.
            If l.Visible Then l.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class

End Namespace
