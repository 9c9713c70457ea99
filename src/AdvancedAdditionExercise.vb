' Models an addition exercise that lays itself out either as a stacked column sum or as a one-line
' equation. CreateStructure builds keyed labels and lines for the chosen orientation.
' RefreshStructureFormat fills in their text, font and colour and measures them.
' CalculateDimensions turns those label sizes into InnerWidth, InnerHeight and OuterWidth, and
' SetLocationLeft and SetLocationTop then place every element using those totals, so the calls
' must run in that order. Edit lets the user retype the operands in AdvancedAdditionExercise's
' editor dialog and then recomputes the sum.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath

Public Class AdvancedAdditionExercise
    Inherits AdvancedOperationsExercise

    Public Sub New(numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    Public Overrides Sub CalculateSolution()
        Dim n1 As Number = NumberGroup.Numbers(0)
        Dim n2 As Number = NumberGroup.Numbers(1)
        ' Only the first two numbers are summed, e.g. 1.5 + 2.25 gives 3.75, and the currency flag
        ' is taken from the first number.
        NumberGroup.Solution.DecimalValue = Decimal.Add(n1.DecimalValue, n2.DecimalValue)
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        ' Decimal padding is switched on only for the column layout.
        If NumberGroup.VerticalOrientation Then
            NumberGroup.Solution.DecimalPadding = True
        Else
            NumberGroup.Solution.DecimalPadding = False
        End If
        NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Sub CreateStructure(orientation As OrientationEnumeration)
        Me.Orientation = orientation
        ' Both collections are emptied first, so rebuilding for a new orientation replaces the old
        ' elements rather than adding to them.
        Labels.Clear()
        Lines.Clear()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    Private Sub CreateNewStructureVertical()
        Dim lbl As XLabel
        Dim line As XLine

        ' Number labels come first and in the same order as NumberGroup.Numbers, because
        ' RefreshStructureFormat assigns their texts by counting through the labels.
        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            lbl = New XLabel
            lbl.Alignment = StringAlignment.Far
            Labels.Add(lbl, "number")
        Next

        lbl = New XLabel
        lbl.Alignment = StringAlignment.Far
        Labels.Add(lbl, "answer")
        lbl = New XLabel
        Labels.Add(lbl, "operand")

        line = New XLine
        Lines.Add(line, "divider")
        line = New XLine
        Lines.Add(line, "answerLine")

    End Sub

    Private Sub CreateNewStructureHorizontal()
        Dim lbl As XLabel
        Dim line As XLine

        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            lbl = New XLabel
            lbl.Alignment = StringAlignment.Far
            Labels.Add(lbl, "number")
            ' Each number is followed by a plus label, except the last, which gets an equals
            ' label, so two numbers give the order number, operand, number, equals, answer.
            If i = NumberGroup.Numbers.Count - 1 Then
                lbl = New XLabel
                lbl.Alignment = StringAlignment.Far
                Labels.Add(lbl, "equals")
            Else
                lbl = New XLabel
                lbl.Alignment = StringAlignment.Far
                Labels.Add(lbl, "operand")
            End If
        Next

        lbl = New XLabel
        lbl.Alignment = StringAlignment.Far
        Labels.Add(lbl, "answer")
        line = New XLine
        Lines.Add(line, "answerLine")
    End Sub

    Public Overrides Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        Dim n As Integer
        ' The counter n moves to the next number on each "number" label, so number texts depend on
        ' label order. The answer is drawn in keyColor and everything else in color.
        For Each lbl As XLabel In Labels
            Select Case lbl.Key
                Case "number"
                    lbl.Text = NumberGroup.Numbers(n).FormattedValue
                    n += 1
                    lbl.Font = font
                    lbl.CalculateDimensions()
                    lbl.Color = color
                Case "operand"
                    lbl.Text = My.Resources.SymbolAddition
                    lbl.Font = font
                    lbl.Color = color
                    lbl.CalculateDimensions()
                Case "equals"
                    lbl.Text = My.Resources.SymbolEquivalent
                    lbl.Font = font
                    lbl.Color = color
                    lbl.CalculateDimensions()
                Case "answer"
                    lbl.Text = NumberGroup.Solution.FormattedValue
                    lbl.Font = font
                    lbl.Color = keyColor
                    lbl.CalculateDimensions()
            End Select
        Next
        For Each line As XLine In Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        ' Only the answer label uses the key colour, so it is the only one that needs recolouring.
        Labels("answer").Color = keyColor
    End Sub

    Public Overrides Sub CalculateDimensions()
        If Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    Private Sub CalculateInnerWidthVertical()
        Dim c As Integer = 0
        Dim w As Integer = 0
        For Each label As XLabel In Labels
            If label.Key = "number" Then
                If c = 0 Then
                    w = label.Width
                Else
                    ' The first number sets the width. A later number that is wider than w minus
                    ' CurrencyAlignmentFactor widens the column to its own width plus that factor,
                    ' e.g. with factor 8, widths 40 then 36 give 36 > 32, so w becomes 44.
                    If label.Width > (w - CurrencyAlignmentFactor) Then
                        w = label.Width + CurrencyAlignmentFactor
                    End If
                End If
                c += 1
            End If
        Next
        ' The plus sign sits at the left edge, so its width is added to the number column.
        w += Labels("operand").Width
        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim w As Integer = 0
        For i = 0 To Labels.Count - 1
            w += Labels(i).Width
            ' The 2-pixel gap after each label matches the step used by SetLocationLeftHorizontal.
            w += 2
        Next
        InnerWidth = w
        OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim i As Integer = 0
        Dim Height As Integer = 0
        For i = 0 To Labels.Count - 1
            If Labels(i).Key = "number" Then
                Height += Labels(i).Height
            End If
        Next
        ' Number heights are stacked, then the answer height plus the 2-pixel gap above it, then
        ' the Width of the answer line.
        Height += Labels("answer").Height + 2
        Height += Lines("answerLine").Width
        InnerHeight = Height
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim Height As Integer = 0
        Height = Labels("answer").Height
        InnerHeight = Height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Dim label As XLabel
        Dim i As Integer
        Dim margin As Integer = ExerciseNumberingAreaWidth
        Labels("operand").Left = left + margin
        ' The answer and the first number are right-aligned to the inner right edge. Later numbers
        ' stop CurrencyAlignmentFactor short of it, which is the extra space
        ' CalculateInnerWidthVertical reserved.
        Labels("answer").Left = left + margin + InnerWidth - Labels("answer").Width
        For Each label In Labels
            If label.Key = "number" Then
                If i = 0 Then
                    label.Left = left + margin + InnerWidth - label.Width
                Else
                    label.Left = left + margin + InnerWidth - label.Width - CurrencyAlignmentFactor
                End If
                i = i + 1
            End If
        Next
        Lines("divider").X1 = left + margin
        Lines("divider").X2 = left + margin + InnerWidth
        Lines("answerLine").X1 = left + margin
        Lines("answerLine").X2 = left + margin + InnerWidth
    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, columnWidth As Integer)
        Dim label As XLabel
        Dim nextLeft As Integer = left + ExerciseNumberingAreaWidth
        ' Labels are laid out left to right in creation order with a 2-pixel gap.
        For Each label In Labels
            label.Left = nextLeft
            nextLeft += label.Width + 2
        Next
        Lines("answerLine").X1 = Labels("answer").Left
        ' The answer line runs from the answer's left edge to the right edge of the column.
        Lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim nextTop As Integer = top
        Dim operandTop As Integer = 0
        ' Numbers stack downwards. The operand label comes after all numbers in the list, so it
        ' takes the top of the last number, and the answer sits 2 pixels below the stack.
        For Each lbl As XLabel In Labels
            Select Case lbl.Key
                Case "number"
                    lbl.Top = nextTop
                    operandTop = nextTop
                    nextTop += lbl.Height
                Case "operand"
                    lbl.Top = operandTop
                Case "answer"
                    lbl.Top = nextTop + 2
            End Select
        Next
        ' The divider is drawn one pixel above the answer, and the answer line directly under it.
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        For Each lbl As XLabel In Labels
            lbl.Top = top
        Next
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Public Overrides Function Edit() As Boolean
        Using editor As New AdvancedAdditionEditor

        ' The group box caption shows this exercise's number.
        editor.GroupBox1.Text = ExerciseNumber.Text

        Dim i As Integer
        For Each n As Number In NumberGroup.Numbers
            ' Boxes are filled by position, one per number in the group, starting at index 0.
            editor.TextBoxArray(i).Text = n.DecimalValue
            editor.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Dim result As DialogResult = editor.ShowDialog()

        If result = DialogResult.OK Then
            i = 0
            For Each n As Number In NumberGroup.Numbers
                ' CDec relies on the editor's closing check, which only lets OK through once every
                ' box parses as a Decimal; an empty box sets the value to 0.
                If editor.TextBoxArray(i).Text <> String.Empty Then
                    Dim DecimalValue As Decimal = CDec(editor.TextBoxArray(i).Text)
                    n.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(DecimalValue)
                    If n.Currency Then
                        ' Currency values are scaled to a fixed two places: 3.5 becomes 35, 7
                        ' becomes 700, and 1.234 is rounded to 1.23, after which DecimalPlaces is
                        ' forced to 2.
                        If n.DecimalPlaces = 1 Then DecimalValue *= 10
                        If n.DecimalPlaces = 0 Then DecimalValue *= 100
                        If n.DecimalPlaces > 2 Then DecimalValue = Decimal.Round(DecimalValue, 2, MidpointRounding.AwayFromZero)
                        n.DecimalPlaces = 2
                    End If
                    n.GeneratedValue = Utilities.RemoveDecimals(DecimalValue)
                Else
                    n.GeneratedValue = 0
                End If
                ' The modified value restarts from the edited value, and the solution is then
                ' recomputed from the new operands.
                n.ModifiedValue = n.GeneratedValue
                n.SetDecimalFormatting()
                i += 1
            Next
            CalculateSolution()
            Return True
        Else
            ' On Cancel the numbers are left unchanged and the caller is told that nothing was
            ' edited.
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim newObject As AdvancedAdditionExercise = CType(MemberwiseClone(), AdvancedAdditionExercise)
        ' The memberwise copy is passed to the one-argument Clone overload, whose result is
        ' returned.
        newObject = CType(Clone(newObject), AdvancedAdditionExercise)
        Return newObject
    End Function
End Class
