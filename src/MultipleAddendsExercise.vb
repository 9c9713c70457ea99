''' <summary>
''' Models an addition exercise with any number of addends. It sums the group's numbers into the
''' solution and builds keyed labels and lines for either a stacked vertical layout or an inline
''' horizontal one, then sizes and positions them. CreateStructure must run first, followed by
''' RefreshStructureFormat to fill text and font, then CalculateDimensions, because SetLocationLeft
''' and SetLocationTop read the stored Orientation, InnerWidth and label sizes that those calls
''' produce. Several loops walk Labels by insertion order, so the order in which the structure
''' methods add labels is what the layout depends on. Edit lets the user retype the addends in a
''' dialog and recalculates the solution when the dialog returns OK.
''' </summary>
Public Class MultipleAddendsExercise
    Inherits AdvancedOperationsExercise

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        ' Resetting to zero first keeps repeated calls from adding onto an earlier sum.
        NumberGroup.Solution.DecimalValue = 0
        For Each number As MyMath.Number In NumberGroup.Numbers
            NumberGroup.Solution.DecimalValue += number.DecimalValue
        Next

        ' The solution takes its currency flag from the first addend, so the group must hold at
        ' least one number here.
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        ' Decimal places come from the sum itself rather than from the addends.
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        If NumberGroup.VerticalOrientation Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If


        ' Formatting is applied last so that it sees the currency, decimal places and padding set
        ' above.
        NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation

        ' Clearing first makes a repeat call rebuild the structure instead of appending a second
        ' set of labels and lines.
        Labels.Clear()
        Lines.Clear()

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    Private Sub CreateNewStructureVertical()
        Dim newLabel As Components.XLabel
        Dim newLine As Components.XLine

        ' There is one right-aligned label per addend, all sharing the key "addend".
        ' RefreshStructureFormat matches them back to Numbers purely by their order.
        For i = 0 To NumberGroup.Numbers.Count - 1
            newLabel = New Components.XLabel
            newLabel.Alignment = StringAlignment.Far
            Me.Labels.Add(newLabel, "addend")
        Next

        newLabel = New Components.XLabel
        newLabel.Alignment = StringAlignment.Far
        Me.Labels.Add(newLabel, "answer")

        ' The operand is added after the answer, and SetLocationTopVertical relies on that order.
        newLabel = New Components.XLabel
        Me.Labels.Add(newLabel, "operand")

        newLine = New Components.XLine
        Me.Lines.Add(newLine, "divider")

        newLine = New Components.XLine
        Me.Lines.Add(newLine, "answerLine")
    End Sub

    Private Sub CreateNewStructureHorizontal()
        Dim newLabel As Components.XLabel
        Dim newLine As Components.XLine

        ' Each addend is followed by a plus sign, or by an equals sign after the last one. With
        ' three numbers this gives addend, +, addend, +, addend, =, then the answer: seven labels.
        For i = 0 To NumberGroup.Numbers.Count - 1
            newLabel = New Components.XLabel
            newLabel.Alignment = StringAlignment.Far
            Me.Labels.Add(newLabel, "addend")
            If i = NumberGroup.Numbers.Count - 1 Then
                newLabel = New Components.XLabel
                newLabel.Alignment = StringAlignment.Far
                Me.Labels.Add(newLabel, "equals")
            Else
                newLabel = New Components.XLabel
                newLabel.Alignment = StringAlignment.Far
                Me.Labels.Add(newLabel, "operand")
            End If
        Next

        newLabel = New Components.XLabel
        newLabel.Alignment = StringAlignment.Far
        Me.Labels.Add(newLabel, "answer")

        newLine = New Components.XLine
        Me.Lines.Add(newLine, "answerLine")
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' The index advances only on addend labels, so the n-th addend label shows Numbers(n).
        Dim index As Integer
        For Each label As Components.XLabel In Labels
            Select Case label.Key
                Case "addend"
                    label.Text = NumberGroup.Numbers(index).FormattedValue
                    index += 1
                    label.Font = font
                    label.CalculateDimensions()
                    label.Color = color
                Case "operand"
                    label.Text = My.Resources.SymbolAddition
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "answer"
                    label.Text = NumberGroup.Solution.FormattedValue
                    label.Font = font
                    ' Only the answer uses keyColor, which is why ApplyKeyColorChange touches just
                    ' that label.
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next

        'lines
        For Each line As Components.XLine In Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' This depends on sizes computed in RefreshStructureFormat, so it has to run after that
    ''' method.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    Private Sub CalculateInnerWidthVertical()
        'find the widest addend
        Dim index As Integer = 0
        Dim maxWidth As Integer = 0
        ' Every addend after the first is drawn CurrencyAlignmentFactor further left, so its width
        ' counts with that offset. For example, with a factor of 5, a first width of 40 and a
        ' second of 38, 38 > 35 gives 43. A third addend of 30 is not above 38, so the result
        ' stays 43.
        For Each label As Components.XLabel In Labels
            If label.Key = "addend" Then
                If index = 0 Then
                    maxWidth = label.Width
                Else
                    If label.Width > maxWidth - CurrencyAlignmentFactor Then
                        maxWidth = label.Width + CurrencyAlignmentFactor
                    End If
                End If
                index += 1
            End If
        Next

        ' The plus sign sits at the left of the column, so its width is added to the widest
        ' addend.
        maxWidth += Labels("operand").Width

        InnerWidth = maxWidth
        OuterWidth = maxWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim addendWidth As Integer = 0

        Dim maxWidth As Integer = 0
        ' Every label's width is added plus a 2-pixel gap, matching the spacing in
        ' SetLocationLeftHorizontal. For example, widths 20, 10, 20, 10 and 30 give 90 + 10 = 100.
        For i = 0 To Labels.Count - 1
            addendWidth = Labels(i).Width
            maxWidth += addendWidth
            maxWidth += 2
        Next

        InnerWidth = maxWidth
        OuterWidth = maxWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer = 0

        Dim labelHeight As Integer = 0
        For i = 0 To Labels.Count - 1
            If Labels(i).Key = "addend" Then
                labelHeight += Labels(i).Height
            End If
        Next
        ' The 2 matches the gap left above the answer in SetLocationTopVertical.
        labelHeight += Labels("answer").Height + 2

        labelHeight += Lines("answerLine").Width


        height += labelHeight

        InnerHeight = height
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0
        ' All horizontal labels share one top, so the answer's height alone sets the height.
        height = Labels("answer").Height
        InnerHeight = height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' The base call runs first, since the vertical and horizontal placement below assumes it
        ' has already been applied.
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        ' The answer is right-aligned to the column's right edge, which is left +
        ' ExerciseNumberingAreaWidth + InnerWidth.
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width

        Dim index As Integer
        For Each label As Components.XLabel In Labels
            If label.Key = "addend" Then
                If index = 0 Then
                    ' The first addend is flush right and the rest are shifted left by
                    ' CurrencyAlignmentFactor, mirroring the extra width reserved in
                    ' CalculateInnerWidthVertical.
                    label.Left = left + ExerciseNumberingAreaWidth + InnerWidth - label.Width
                Else
                    label.Left = left + ExerciseNumberingAreaWidth + InnerWidth - label.Width - CurrencyAlignmentFactor
                End If
                index += 1
            End If
        Next

        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
        Lines("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim labelLeft As Integer = left + ExerciseNumberingAreaWidth
        For Each label As Components.XLabel In Labels
            ' Labels are laid left to right in insertion order, each 2 pixels after the previous
            ' one's right edge.
            label.Left = labelLeft
            labelLeft += label.Width + 2
        Next

        ' The answer line runs from the answer's left edge to the right edge of the column, not to
        ' the answer's own right edge.
        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationTopVertical()
        Else
            SetLocationTopHorizontal()
        End If
    End Sub

    Private Sub SetLocationTopVertical()
        ' Me.Top was just set by the base SetLocationTop call.
        Dim labelTop As Integer = Me.Top
        Dim firstLabelTop As Integer = 0
        For Each label As Components.XLabel In Labels
            Select Case label.Key
                Case "addend"
                    label.Top = labelTop
                    firstLabelTop = labelTop
                    labelTop += label.Height
                Case "operand"
                    ' firstLabelTop is overwritten on every addend, and the operand comes after
                    ' all addends, so the plus sign lines up with the last addend row. For
                    ' example, three addends of height 20 from top 100 sit at 100, 120 and 140,
                    ' the operand at 140 and the answer at 162.
                    label.Top = firstLabelTop
                Case "answer"
                    label.Top = labelTop + 2
            End Select
        Next

        'lines
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
        ' The divider sits one pixel above the answer, inside its 2-pixel gap, and the answer line
        ' sits directly under the answer.
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Private Sub SetLocationTopHorizontal()
        For Each label As Components.XLabel In Labels
            label.Top = Top
        Next

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Public Overrides Function Edit() As Boolean
        ' The text boxes are filled in the order of Numbers, so the editor must offer at least as
        ' many boxes as there are addends.
        Dim editor As New MultipleAddendsEditor
        editor.GroupBox1.Text = ExerciseNumber.Text

        Dim index As Integer = 0
        For Each number As MyMath.Number In NumberGroup.Numbers
            editor.TextBoxArray(index).Text = number.DecimalValue
            editor.TextBoxArray(index).Enabled = True

            index += 1
        Next

        Dim result As DialogResult = editor.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then
            index = 0
            Dim newValue As Decimal
            For Each number As MyMath.Number In NumberGroup.Numbers
                ' A blank box sets the addend to zero.
                If editor.TextBoxArray(index).Text <> String.Empty Then
                    ' This uses VB's implicit string-to-Decimal conversion, so text that does not
                    ' parse as a number raises an InvalidCastException.
                    newValue = editor.TextBoxArray(index).Text
                    number.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(newValue)
                    ' Currency values are brought to two decimal places before RemoveDecimals. For
                    ' example, 3.5 becomes 35, 4 becomes 400, and 2.345 rounds away from zero to
                    ' 2.35.
                    If number.Currency Then
                        If number.DecimalPlaces = 1 Then newValue *= 10
                        If number.DecimalPlaces = 0 Then newValue *= 100
                        If number.DecimalPlaces > 2 Then newValue = Math.Round(newValue, 2, MidpointRounding.AwayFromZero)
                        number.DecimalPlaces = 2
                    End If
                    number.GeneratedValue = MyMath.Utilities.RemoveDecimals(newValue)
                Else
                    number.GeneratedValue = 0
                End If
                ' ModifiedValue is reset to the new generated value so that both agree after
                ' editing.
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()

                index += 1
            Next

            editor.Dispose()
            ' The solution is recomputed from the edited addends, and True tells the caller the
            ' exercise changed. The dialog is disposed on both paths.
            CalculateSolution()
            Return True
        Else
            editor.Dispose()
            Return False
        End If
    End Function

    Public Overrides Function Clone() As Object
        ' The shallow copy from MemberwiseClone is passed to the one-argument Clone overload, and
        ' that overload's result is what gets returned.
        Dim newExercise As MultipleAddendsExercise = MemberwiseClone()
        newExercise = CType(Clone(newExercise), MultipleAddendsExercise)
        Return newExercise
    End Function
End Class
