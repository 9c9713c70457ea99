' Lays out and edits one rounding exercise: the number's digits drawn side by side, then an equals
' sign and the rounded answer above an underline. CreateStructure builds the labels from the
' shared value set. RefreshStructureFormat then fills in text and font, CalculateDimensions sizes
' them, and SetLocationLeft and SetLocationTop place them, in that order. Edit shows
' RoundingNumbersEditor, writes the result back into the value set and rebuilds the labels.
' WriteXml and Clone save or copy that value set.
Imports System.Xml
Public Class RoundingNumbersExercise
    Inherits GeneralExercise

    ''' <summary>
    ''' Holds all exercise data. Labels are only a view of it and must be rebuilt when its digits
    ''' change.
    ''' </summary>
    Friend Property ValueSet As RoundingNumbersValueSet

    Public Sub New(ByVal valueSet As RoundingNumbersValueSet)
        Me.ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' Adds one "digit" label per digit in digit order, then "equals" and "answer". Later methods
    ''' rely on that order. Clearing first lets Edit rebuild when the digit count changes. The new
    ''' labels have no text until RefreshStructureFormat runs.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        Me.Labels.Clear()
        Me.Lines.Clear()

        Dim nextLabel As Components.XLabel

        For i As Integer = 0 To Me.ValueSet.DigitizedNumber.Digits.Count - 1
            nextLabel = New Components.XLabel
            nextLabel.Alignment = StringAlignment.Far
            Me.Labels.Add(nextLabel, "digit")
        Next

        nextLabel = New Components.XLabel
        nextLabel.Alignment = StringAlignment.Far
        Me.Labels.Add(nextLabel, "equals")

        nextLabel = New Components.XLabel
        nextLabel.Alignment = StringAlignment.Far
        Me.Labels.Add(nextLabel, "answer")

        Dim nextLine As New Components.XLine
        Me.Lines.Add(nextLine, "answerLine")

    End Sub
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        ' Walks Digits in step with the digit labels, so the label count must still match the
        ' current DigitizedNumber.
        Dim digitCounter As Integer

        For Each nextLabel As Components.XLabel In Me.Labels
            Select Case nextLabel.Key
                Case "digit"
                    nextLabel.Text = Me.ValueSet.DigitizedNumber.Digits(digitCounter).StringValue
                    nextLabel.Font = font
                    If Me.ValueSet.DigitizedNumber.Digits(digitCounter).Selected Then
                        ' The underline marks the selected digit. Dimensions are measured
                        ' afterwards, so they include the new style.
                        nextLabel.ChangeFontToUnderlineStyle()
                    End If
                    digitCounter += 1
                    nextLabel.CalculateDimensions()
                    nextLabel.Color = color
            End Select
        Next

        For Each nextLabel As Components.XLabel In Me.Labels
            Select Case nextLabel.Key
                Case "equals"
                    nextLabel.Text = My.Resources.SymbolEquivalent
                    nextLabel.Font = font
                    nextLabel.Color = color
                    nextLabel.CalculateDimensions()
                Case "answer"
                    nextLabel.Text = Me.ValueSet.GetFormattedAnswer()
                    nextLabel.Font = font
                    nextLabel.Color = keyColor
                    nextLabel.CalculateDimensions()
            End Select
        Next

        For Each nextLine As Components.XLine In Me.Lines
            nextLine.Color = color
        Next

    End Sub

    Public Overrides Sub CalculateDimensions()

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub
    ''' <summary>
    ''' Digits are measured exactly and abut with no gap. Other labels use their computed width plus
    ''' 2. Example: three digits of 7 px, equals 8 and answer 20 give 21+10+22 = 53.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Integer = 0

        For Each nextLabel As Components.XLabel In Me.Labels
            If nextLabel.Key = "digit" Then
                nextLabel.Width = Utilities.GetStringWidthExact(nextLabel.Text, nextLabel.Font)
                width += nextLabel.Width
            Else
                width += nextLabel.Width
                width += 2 'space
            End If
        Next

        Me.InnerWidth = width
        Me.OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0
        ' All labels share one font and top, so the answer label's height stands for the row.
        height = Me.Labels("answer").Height
        Me.InnerHeight = height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        Dim nextLabel As Components.XLabel
        ' Digits start 6 px past the numbering area, followed by a 2 px gap. Then come equals and
        ' answer, each followed by 2 px.
        Dim tempLocation As Integer = left + ExerciseNumberingAreaWidth + 6

        'set labels X coordinates
        For Each nextLabel In Me.Labels
            If nextLabel.Key = "digit" Then
                nextLabel.Left = tempLocation
                tempLocation += nextLabel.Width
            End If
        Next

        tempLocation += 2 'spacer

        For Each nextLabel In Me.Labels
            If nextLabel.Key <> "digit" Then
                nextLabel.Left = tempLocation
                tempLocation += (nextLabel.Width + 2) 'spacer
            End If
        Next

        Me.Lines("answerLine").X1 = Me.Labels("answer").Left
        ' The underline runs from the answer's left edge to the column's right edge.
        Me.Lines("answerLine").X2 = left + columnWidth

    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        For Each nextLabel As Components.XLabel In Me.Labels
            nextLabel.Top = Me.Top
        Next

        ' Drawn at the answer's bottom edge and kept horizontal.
        Me.Lines("answerLine").Y1 = Me.Labels("answer").Top + Me.Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Lines("answerLine").Y1

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Me.Labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Returns True only when the value set was changed and the labels rebuilt. The caller must
    ''' then redo formatting, sizing and placement.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using editor As New RoundingNumbersEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = Me.ValueSet.DecimalValue
        editor.ComboBox1.Text = Me.ValueSet.RoundTo

        Dim answer As DialogResult = editor.ShowDialog

        If answer = Windows.Forms.DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then

                ' The editor's closing check already rejected text that is not a number.
                Me.ValueSet.DecimalValue = CDec(editor.TextBox1.Text)

                Me.ValueSet.RoundTo = editor.ComboBox1.Text
                Me.ValueSet.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(Me.ValueSet.DecimalValue)
                If ValueSet.IsCurrency Then
                    ' Currency keeps at least two places: 5 becomes 5.00 and 5.5 becomes 5.50,
                    ' while 5.125 keeps 3.
                    If ValueSet.DecimalPlaces = 0 Then
                        ValueSet.DecimalPlaces = 2
                    ElseIf ValueSet.DecimalPlaces = 1 Then
                        ValueSet.DecimalPlaces = 2
                    End If
                End If

                ' The digits are rebuilt with the adjusted place count. Then the round-to choice
                ' is applied and the rounded value recomputed, all before CreateStructure reads
                ' the new digits.
                Me.ValueSet.DigitizedNumber.NumberToDigits(Me.ValueSet.FormattedValue(), Me.ValueSet.DecimalPlaces)
                Me.ValueSet.SetRoundToPoint(Me.ValueSet.RoundTo)
                Me.ValueSet.RoundValue()

                Me.CreateStructure()
                Return True
            End If

        End If

        ' A Cancel result or empty text leaves the value set unchanged.
        Return False
        End Using

    End Function

    Public Overrides Function AcquireFormattedSolution() As String

        Return Me.ValueSet.GetFormattedAnswer()

    End Function
    ''' <summary>
    ''' Writes an exercise element holding a valueSet element with three attributes. The
    ''' "integerValue" attribute holds Number. Nothing is written for a Nothing writer. The two
    ''' caught exception types are swallowed, and the same writer is returned either way.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        Try
            If Not writer Is Nothing Then
                writer.WriteStartElement("exercise")

                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("integerValue", Me.ValueSet.Number)
                writer.WriteAttributeString("roundedValue", Me.ValueSet.RoundedValue)
                writer.WriteAttributeString("decimalPlaces", Me.ValueSet.DecimalPlaces)
                writer.WriteEndElement() 'valueSet

                writer.WriteEndElement() 'exercise
            End If

            Return writer

        Catch invalidEx As InvalidOperationException
            Return writer
        Catch argumentEx As ArgumentException
            Return writer
        End Try

    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares the ValueSet reference, so it is cloned separately to keep edits
        ' to the copy from changing the original.
        Dim clonedExercise As RoundingNumbersExercise = DirectCast(Me.MemberwiseClone, RoundingNumbersExercise)
        clonedExercise.ValueSet = DirectCast(Me.ValueSet.Clone, RoundingNumbersValueSet)
        ' The copy then goes through the Clone overload that takes an exercise.
        clonedExercise = DirectCast(Me.Clone(clonedExercise), RoundingNumbersExercise)
        Return clonedExercise
    End Function

End Class
