' Builds, measures and places the on-screen layout of a multiplication exercise whose numbers live
' in a NumberGroup, and works out its answer. CalculateSolution multiplies the first two numbers
' into the group's Solution. CreateStructure builds keyed labels and lines for a stacked
' (vertical) or inline (horizontal) layout, and RefreshStructureFormat fills in their text, font
' and colour. CalculateDimensions then measures them, and SetLocationLeft and SetLocationTop
' position them. CreateStructure must run first, because every later step looks labels up by key
' or walks them in insertion order, and the placing steps read InnerWidth, which measuring sets.
' Edit lets the user retype the values in a dialog and recomputes the answer.
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio6.MyMath.Utilities
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports SmartPropertyGrid
Imports VisualHint.SmartPropertyGrid

Public Class AdvancedMultiplicationMultipliersExercise
    Inherits AdvancedOperationsExercise

#Region "Construction"

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

#End Region

#Region "ExerciseIrregularProgrammatic - Calculate Solution Methods"

    ''' <summary>
    ''' Only items 0 and 1 of the group enter the product, and the answer's currency flag is copied
    ''' from the first number. Padding is turned off and the decimal-place count is derived from the
    ''' product's own value, so the answer shows the places the product actually carries rather than
    ''' a fixed count.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim n1 As Number
        Dim n2 As Number

        n1 = NumberGroup.Numbers.Item(0)
        n2 = NumberGroup.Numbers.Item(1)

        NumberGroup.Solution.DecimalValue = n1.DecimalValue * n2.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.DecimalPlaces = GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.SetFormatting()


    End Sub

#End Region

#Region "ExerciseIrregularProgrammatic - CreateStructure Methods"

    ''' <summary>
    ''' Clearing first keeps a rebuild from stacking new labels on old ones. Orientation is stored
    ''' because CalculateDimensions, SetLocationLeft and SetLocationTop all branch on it later.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        Me.Orientation = orientation
        Me.Labels.Clear()
        Me.Lines.Clear()

        If Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Several labels share the key "number" and are added in the same order as
    ''' NumberGroup.Numbers. RefreshStructureFormat relies on that order to pair each label with its
    ''' value. The answer is added before the single operand sign, an order SetLocationTopVertical
    ''' depends on.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim num As XLabel
        Dim line As XLine

        For ctr = 0 To NumberGroup.Numbers.Count - 1
            num = New XLabel
            num.Alignment = StringAlignment.Far
            Me.Labels.Add(num, "number")
        Next

        num = New XLabel
        num.Alignment = StringAlignment.Far
        Me.Labels.Add(num, "answer")

        num = New XLabel
        Me.Labels.Add(num, "operand")

        line = New XLine
        Me.Lines.Add(line, "divider")

        line = New XLine
        Me.Lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' Each number is followed by a multiplication sign, except the last, which is followed by an
    ''' equals sign. For example, two numbers give number, operand, number, equals, answer.
    ''' SetLocationLeftHorizontal lays labels out left to right in exactly this order.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim num As XLabel
        Dim line As XLine

        For ctr = 0 To NumberGroup.Numbers.Count - 1
            num = New XLabel
            num.Alignment = StringAlignment.Far
            Me.Labels.Add(num, "number")

            If ctr = NumberGroup.Numbers.Count - 1 Then
                num = New XLabel
                num.Alignment = StringAlignment.Far
                Me.Labels.Add(num, "equals")
            Else
                num = New XLabel
                num.Alignment = StringAlignment.Far
                Me.Labels.Add(num, "operand")
            End If
        Next

        num = New XLabel
        num.Alignment = StringAlignment.Far
        Me.Labels.Add(num, "answer")

        line = New XLine
        Me.Lines.Add(line, "answerLine")
    End Sub

#End Region

#Region "ExerciseIrregularProgrammatic - RefreshStructureFormat Methods"

    ''' <summary>
    ''' ctr starts at 0 and advances on each "number" label, so the nth number label receives the
    ''' nth number's formatted value. The answer alone is drawn in keyColor.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)
        Dim ctr As Integer
        For Each num In Me.Labels
            Select Case num.Key
                Case "number"
                    num.Text = NumberGroup.Numbers(ctr).FormattedValue
                    ctr += 1
                    num.Font = font
                    num.CalculateDimensions()
                    num.Color = color

                Case "operand"
                    num.Text = My.Resources.SymbolMultiplication
                    num.Font = font
                    num.Color = color
                    num.CalculateDimensions()

                Case "equals"
                    num.Text = My.Resources.SymbolEquivalent
                    num.Font = font
                    num.Color = color
                    num.CalculateDimensions()

                Case "answer"
                    num.Text = Me.NumberGroup.Solution.FormattedValue
                    num.Font = font
                    num.Color = keyColor
                    num.CalculateDimensions()

            End Select
        Next

        For Each line In Lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Only the answer label carries the key colour, so it is the only label recoloured.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Me.Labels.Item("answer").Color = keyColor
    End Sub
#End Region


    Public Overrides Sub CalculateDimensions()
        If Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The first number label sets the starting width. Every later number label is shifted left by
    ''' CurrencyAlignmentFactor in SetLocationLeftVertical, so it needs that much extra room. For
    ''' example, first width 40, factor 5 and second width 38: 38 &gt; 35, so the width becomes 43.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim count As Integer = 0
        Dim widthView As Integer = 0

        For Each num As XLabel In Labels
            If num.Key = "number" Then
                If count = 0 Then
                    widthView = num.Width
                Else
                    If num.Width > widthView - CurrencyAlignmentFactor Then
                        widthView = num.Width + CurrencyAlignmentFactor
                    End If
                End If
                count += 1
            End If
        Next

        ' This second pass guarantees the width is at least the widest number label. The operand's
        ' width is then added, because the sign sits at the left edge beside the numbers.
        For count = 0 To Labels.Count - 1
            If Labels.Item(count).Key = "number" Then
                If Labels.Item(count).Width > widthView Then
                    widthView = Labels.Item(count).Width
                End If
            End If
        Next
        widthView += Labels("operand").Width
        ' The answer row spans the whole inner width, so the width is never less than the answer's.
        If Labels("answer").Width > widthView Then
            widthView = Labels("answer").Width
        End If
        Me.InnerWidth = widthView
        Me.OuterWidth = widthView + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Sums every label's width plus a 2-pixel gap after each, the same spacing
    ''' SetLocationLeftHorizontal uses. For example, widths 20, 10, 20, 10, 30 give 90 + 5×2 = 100.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim count As Integer = 0
        Dim widthView As Integer = 0

        For count = 0 To Labels.Count - 1
            widthView += Labels.Item(count).Width
            widthView += 2
        Next

        Me.InnerWidth = widthView
        Me.OuterWidth = widthView + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Stacks the number heights, then adds the answer's height plus the 2-pixel gap that
    ''' SetLocationTopVertical leaves above the answer, then the answer line's Width.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim count As Integer = 0
        Dim heightView As Integer = 0

        For count = 0 To Labels.Count - 1
            If Labels.Item(count).Key = "number" Then
                heightView += Labels.Item(count).Height
            End If
        Next
        heightView += (Labels.Item("answer").Height + 2)
        heightView += Lines("answerLine").Width
        Me.InnerHeight = heightView
    End Sub

    ''' <summary>
    ''' All labels share one row, so the height is the answer label's height alone.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim heightView As Integer = 0

        heightView = Labels.Item("answer").Height
        Me.InnerHeight = heightView
    End Sub


    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Everything right-aligns on the inner right edge (left + numbering area + InnerWidth), while
    ''' the operand sits at the inner left edge.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels.Item("answer").Width

        ' count defaults to 0, so the first number label is the one left unshifted. Later number
        ' labels move left by CurrencyAlignmentFactor, the room reserved for them in
        ' CalculateInnerWidthVertical.
        Dim count As Integer
        For Each num As XLabel In Labels
            If num.Key = "number" Then
                If count = 0 Then
                    num.Left = left + ExerciseNumberingAreaWidth + InnerWidth - num.Width
                Else
                    num.Left = left + ExerciseNumberingAreaWidth + InnerWidth - num.Width - CurrencyAlignmentFactor
                End If
                count += 1
            End If
        Next

        ' Both rules span the full inner width.
        Lines.Item("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines.Item("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

        Lines.Item("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines.Item("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub

    ''' <summary>
    ''' Labels are placed left to right in collection order with a 2-pixel gap. The answer line then
    ''' runs from the answer's left edge to the right edge of the column.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnwidth As Integer)
        Dim nextLeft As Integer
        nextLeft = left + ExerciseNumberingAreaWidth
        For Each num As XLabel In Labels
            num.Left = nextLeft
            nextLeft += num.Width + 2
        Next

        Lines.Item("answerLine").X1 = Labels("answer").Left
        Lines.Item("answerLine").X2 = left + columnwidth

    End Sub


    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' tempTop2 tracks the bottom of the number stack, and tempTop1 the top of the most recent
    ''' number label. The operand comes after all the numbers in collection order, so it lines up
    ''' with the last number row. The answer sits 2 pixels below the stack.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim tempTop1 As Integer
        Dim tempTop2 As Integer

        tempTop2 = top
        For Each num In Labels
            Select Case num.Key
                Case "number"
                    num.Top = tempTop2
                    tempTop1 = tempTop2
                    tempTop2 += num.Height

                Case "operand"
                    num.Top = tempTop1

                Case "answer"
                    num.Top = tempTop2 + 2
            End Select
        Next

        ' The divider sits 1 pixel above the answer, inside the 2-pixel gap. The answer line sits
        ' on the answer's bottom edge.
        Lines("divider").Y1 = Labels.Item("answer").Top - 1
        Lines("divider").Y2 = Labels.Item("answer").Top - 1

        Lines("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height
    End Sub

    ''' <summary>
    ''' Every label shares the given top, and the answer line is drawn under the answer.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        For Each num In Labels
            num.Top = top
        Next
        Lines("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height
    End Sub

    ''' <summary>
    ''' The dialog's text boxes are filled with the current values in number order. On OK, each
    ''' non-empty box is converted to Decimal and an empty box yields 0. For a currency number, 1
    ''' place is scaled by 10 and 0 places by 100, more than 2 places are rounded away from zero to
    ''' 2, and the number is then fixed at 2 places. For example, 3.5 becomes 35 and 3 becomes 300.
    ''' Cancel returns False and leaves the numbers untouched.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim ctr As Integer
        Dim n As Number
        Dim temp As Decimal

        Dim ed As New AdvancedMultiplicationEditor
        ' Titles the dialog's group box with this exercise's number text.
        ed.GroupBox1.Text = Me.ExerciseNumber.Text

        For Each n In NumberGroup.Numbers
            ed.TextBoxArray(ctr).Text = n.DecimalValue
            ed.TextBoxArray(ctr).Enabled = True
            ctr += 1
        Next

        Dim result As DialogResult
        result = ed.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            ctr = 0
            For Each num In NumberGroup.Numbers
                If ed.TextBoxArray(ctr).Text <> String.Empty Then
                    temp = ed.TextBoxArray(ctr).Text
                    num.DecimalPlaces = GetNumberOfDecimalPlaces(temp)
                    If num.Currency = True Then
                        If num.DecimalPlaces = 1 Then temp *= 10
                        If num.DecimalPlaces = 0 Then temp *= 100
                        If num.DecimalPlaces > 2 Then temp = Decimal.Round(temp, 2, MidpointRounding.AwayFromZero)
                        num.DecimalPlaces = 2
                    End If
                    num.GeneratedValue = RemoveDecimals(temp)
                Else
                    num.GeneratedValue = 0
                End If
                num.ModifiedValue = num.GeneratedValue
                num.SetDecimalFormatting()
                ctr += 1
            Next
            ' Recomputes the answer only after every number has been updated.
            CalculateSolution()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Makes a shallow copy, then hands it to the base class's Clone overload before returning it.
    ''' </summary>
    Public Overloads Overrides Function Clone() As Object
        Dim newEx As AdvancedMultiplicationMultipliersExercise
        newEx = MemberwiseClone()
        newEx = Clone(newEx)
        Return newEx
    End Function

End Class
