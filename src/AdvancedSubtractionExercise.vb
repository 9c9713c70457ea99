' Models a two-operand subtraction exercise: it computes the difference, then builds, sizes and
' places the labels and lines that draw it either stacked vertically or on one row. A layout pass
' runs CreateStructure, then RefreshStructureFormat to set texts and fonts, then
' CalculateDimensions, then SetLocationLeft and SetLocationTop, because each step reads values the
' previous one set. Labels and Lines are keyed collections shared by all these steps, and several
' steps rely on visiting them in the order they were added. Edit reopens the operands in the
' editor dialog, writes them back and recalculates the solution.
Option Strict On
Option Explicit On

Imports ZallaLor.MathResourceStudio6.Components

Public Class AdvancedSubtractionExercise
    Inherits AdvancedOperationsExercise

    Public Sub New(numberGroup As MyMath.NumberGroup)

        MyBase.New(numberGroup)

    End Sub

    Public Overrides Sub CalculateSolution()
        Dim minuend As MyMath.Number = NumberGroup.Numbers(0)
        Dim subtrahend As MyMath.Number = NumberGroup.Numbers(1)

        ' For 12.5 minus 3.25 the solution value is 9.25. The currency flag is copied from the
        ' minuend, and the decimal places are recounted from the result.
        NumberGroup.Solution.DecimalValue = Decimal.Subtract(minuend.DecimalValue, subtrahend.DecimalValue)
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)

        ' The vertical layout pads decimals in the solution and the horizontal layout does not.
        If NumberGroup.VerticalOrientation Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If

        NumberGroup.Solution.SetFormatting()

    End Sub

    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation
        ' Clearing both collections first means a repeated call rebuilds the structure instead of
        ' adding a second set under the same keys.
        Labels.Clear()
        Lines.Clear()
        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Labels are added as numbers, then answer, then operator. SetLocationTopVertical depends on
    ''' that order: it reaches the operator after all numbers are stacked, so the operator lines up
    ''' with the last number.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim xLabel1 As XLabel
        Dim xLine1 As XLine
        Dim index As Integer

        'create operand labels
        For index = 0 To NumberGroup.Numbers.Count - 1
            xLabel1 = New XLabel()
            xLabel1.Alignment = StringAlignment.Far
            Labels.Add(xLabel1, "number")
        Next

        'create answer label
        xLabel1 = New XLabel()
        xLabel1.Alignment = StringAlignment.Far
        Labels.Add(xLabel1, "answer")

        'create operator label
        xLabel1 = New XLabel()
        Labels.Add(xLabel1, "operand")

        'create divider line
        xLine1 = New XLine()
        Lines.Add(xLine1, "divider")

        'create answer line
        xLine1 = New XLine()
        Lines.Add(xLine1, "answerLine")

    End Sub

    ''' <summary>
    ''' For two operands the labels end up as number, operator, number, equals, answer. This is also
    ''' the left-to-right order SetLocationLeftHorizontal places them in, and this layout has no
    ''' divider line.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim xLabel1 As XLabel
        Dim xLine1 As XLine
        Dim Index As Integer

        'create labels
        For Index = 0 To NumberGroup.Numbers.Count - 1

            'create number labels
            xLabel1 = New XLabel()
            xLabel1.Alignment = StringAlignment.Far
            Labels.Add(xLabel1, "number")

            'create operand and equals labels
            If Index = NumberGroup.Numbers.Count - 1 Then
                xLabel1 = New XLabel()
                xLabel1.Alignment = StringAlignment.Far
                Labels.Add(xLabel1, "equals")
            Else
                xLabel1 = New XLabel()  'operator label
                xLabel1.Alignment = StringAlignment.Far
                Labels.Add(xLabel1, "operand")
            End If

        Next

        'create answer label
        xLabel1 = New XLabel()
        xLabel1.Alignment = StringAlignment.Far
        Labels.Add(xLabel1, "answer")

        'create answer line
        xLine1 = New XLine()
        Lines.Add(xLine1, "answerLine")

    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keycolor As Color)
        Dim Index As Integer

        'formats labels
        For Each xLabel1 As XLabel In Labels
            Select Case xLabel1.Key
                Case "number"
                    ' Index counts only number labels, so the nth number label gets the nth
                    ' operand's text, provided number labels are visited in the order they were
                    ' added.
                    xLabel1.Text = NumberGroup.Numbers(Index).FormattedValue
                    Index += 1
                    xLabel1.Font = font
                    xLabel1.CalculateDimensions()
                    xLabel1.Color = color
                Case "operand"
                    xLabel1.Text = My.Resources.SymbolSubtraction
                    xLabel1.Font = font
                    xLabel1.Color = color
                    xLabel1.CalculateDimensions()
                Case "equals"
                    xLabel1.Text = My.Resources.SymbolEquivalent
                    xLabel1.Font = font
                    xLabel1.Color = color
                    xLabel1.CalculateDimensions()
                Case "answer"
                    xLabel1.Text = NumberGroup.Solution.FormattedValue
                    xLabel1.Font = font
                    ' Only the answer uses the key colour, which is why ApplyKeyColorChange
                    ' recolours just that label.
                    xLabel1.Color = keycolor
                    xLabel1.CalculateDimensions()
            End Select
        Next

        'set line colors
        For Each xLine1 As XLine In Lines
            xLine1.Color = color
        Next

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keycolor As Color)
        Labels("answer").Color = keycolor
    End Sub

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
        Dim Index As Integer = 0

        'find maximum numerals width
        Dim xLabel1 As XLabel
        Dim MaximumNumeralWidth As Integer = 0
        For Each xLabel1 In Labels
            If xLabel1.Key = "number" Then 'only numbers, not operators, atc.
                If Index = 0 Then
                    MaximumNumeralWidth = xLabel1.Width
                ElseIf xLabel1.Width > MaximumNumeralWidth - CurrencyAlignmentFactor Then
                    MaximumNumeralWidth = xLabel1.Width + CurrencyAlignmentFactor
                End If
                Index += 1
            End If
        Next

        'calculate inner width
        Dim ActualWidth As Integer = MaximumNumeralWidth + Labels("operand").Width

        'calculate layout area size
        InnerWidth = ActualWidth
        OuterWidth = ActualWidth + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim Index As Integer = 0
        Dim ActualWidth As Integer = 0

        'add widths
        For Index = 0 To Labels.Count - 1
            ' Each label adds its width plus a gap of 2, matching the spacing
            ' SetLocationLeftHorizontal uses when placing them.
            ActualWidth += Labels(Index).Width
            ActualWidth += 2
        Next

        'calculate layout area size
        InnerWidth = ActualWidth
        OuterWidth = ActualWidth + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim Index As Integer = 0
        Dim ActualHeight As Integer = 0

        'find number line
        For Index = 0 To Labels.Count - 1
            ' Numbers stack, so their heights add up. For example, two numbers of height 20, an
            ' answer of height 20 plus the 2 gap, and an answer line width of 1 give 40 + 22 + 1 =
            ' 63.
            If Labels(Index).Key = "number" Then ActualHeight += Labels(Index).Height
        Next

        'add answer line
        ActualHeight += Labels("answer").Height + 2

        'add space between numbers and answer
        ActualHeight += Lines("answerLine").Width

        'adjust for inner height
        InnerHeight = ActualHeight

    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim ActualHeight As Integer = 0

        'find number line
        ActualHeight = Labels("answer").Height

        'adjust for inner height
        InnerHeight = ActualHeight

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' The helpers use InnerWidth, so CalculateDimensions must already have run.
        MyBase.SetLocationLeft(left, columnWidth)
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)

        'align labels
        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width
        Dim Index As Integer = 0
        For Each xLabel1 As XLabel In Labels
            If xLabel1.Key = "number" Then 'only numbers, not operators, atc.
                If Index = 0 Then
                    ' The first number is right-aligned to the inner right edge, and each later
                    ' number is shifted left by CurrencyAlignmentFactor, the room reserved in
                    ' CalculateInnerWidthVertical.
                    xLabel1.Left = left + ExerciseNumberingAreaWidth + InnerWidth - xLabel1.Width
                Else
                    xLabel1.Left = left + ExerciseNumberingAreaWidth + InnerWidth - xLabel1.Width - CurrencyAlignmentFactor
                End If
                Index += 1
            End If
        Next

        'align divider line
        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

        'align lines
        Lines("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)

        'align numbers
        Dim Lft As Integer = left + ExerciseNumberingAreaWidth
        For Each xLabel1 As XLabel In Labels
            xLabel1.Left = Lft
            Lft = Lft + xLabel1.Width + 2
        Next

        'align lines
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
        ' The Top property is read after the base call instead of using the argument.
        Dim Tp As Integer = Top
        Dim NumbersTop As Integer = 0
        For Each xLabel1 As XLabel In Labels
            Select Case xLabel1.Key
                Case "number"
                    xLabel1.Top = Tp
                    ' NumbersTop holds the last number's top by the time the operator label is
                    ' reached, because the operator was added after the numbers.
                    NumbersTop = Tp
                    Tp = Tp + xLabel1.Height
                Case "operand"
                    xLabel1.Top = NumbersTop
                Case "answer"
                    ' The answer sits 2 below the last number, matching the extra 2 in
                    ' CalculateInnerHeightVertical.
                    xLabel1.Top = Tp + 2
            End Select
        Next

        'align divider line
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1

        'align lines
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Private Sub SetLocationTopHorizontal()
        For Each xLabel1 As XLabel In Labels
            xLabel1.Top = Top
        Next

        'align lines
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Public Overrides Function Edit() As Boolean
        Using myEditor As New AdvancedSubtractionEditor
        myEditor.GroupBox1.Text = ExerciseNumber.Text

        Dim Index As Integer
        For Each number As MyMath.Number In NumberGroup.Numbers
            ' Index starts at 0 by default, and operands map to the editor's text boxes in order.
            myEditor.TextBoxArray(Index).Text = CStr(number.DecimalValue)
            myEditor.TextBoxArray(Index).Enabled = True
            Index += 1
        Next

        Dim dialogResult As DialogResult = myEditor.ShowDialog()
        If dialogResult = Windows.Forms.DialogResult.OK Then

            'validate numbers
            Index = 0
            For Each number As MyMath.Number In NumberGroup.Numbers
                Dim decValue As Decimal
                ' An empty box gives a generated value of 0.
                If Not myEditor.TextBoxArray(Index).Text = String.Empty Then
                    decValue = CDec(myEditor.TextBoxArray(Index).Text)
                    number.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(decValue)
                    ' Currency entries are scaled to two decimal places. If the places count for
                    ' 3.5 is 1, it becomes 35.0, and 4 with 0 places becomes 400. Values with more
                    ' than 2 places are rounded to 2, values with exactly 2 are kept, and
                    ' DecimalPlaces is then fixed at 2.
                    If number.Currency Then 'convert value to pennies
                        Select Case number.DecimalPlaces
                            Case 1 : decValue = decValue * 10
                            Case 0 : decValue = decValue * 100
                            Case Is > 2 : decValue = Decimal.Round(decValue, 2, MidpointRounding.AwayFromZero)
                        End Select
                        number.DecimalPlaces = 2
                    End If
                    number.GeneratedValue = MyMath.Utilities.RemoveDecimals(decValue)
                Else
                    number.GeneratedValue = 0
                End If
                ' The modified value is reset to the freshly generated one, so earlier
                ' modifications are discarded.
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()
                Index += 1
            Next

            'calculate modified solution
            CalculateSolution()
            Return True

        Else
            Return False
        End If
        End Using

    End Function

    Public Overrides Function Clone() As Object
        ' The memberwise copy is passed to the Clone overload that takes an argument, and the
        ' result is cast back to this type.
        Dim result As AdvancedSubtractionExercise = CType(MemberwiseClone(), AdvancedSubtractionExercise)
        result = CType(Clone(result), AdvancedSubtractionExercise)
        Return result
    End Function

End Class
