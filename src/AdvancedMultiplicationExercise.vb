' Multiplication exercise that computes the product of its group's first two numbers and lays out
' keyed labels and lines in a stacked vertical form or an inline horizontal form. The layout
' relies on a call order. CreateStructure builds the components, and RefreshStructureFormat fills
' in the text and font and measures each label. CalculateDimensions derives InnerWidth and
' InnerHeight from those measurements, and then SetLocationLeft and SetLocationTop place
' everything using InnerWidth. Labels keyed "number" are matched to NumberGroup.Numbers by their
' order in the collection. Edit round-trips the values through AdvancedMultiplicationEditor and
' recalculates the solution.
Imports ZallaLor.MathResourceStudio6.Enumerations

Public Class AdvancedMultiplicationExercise
    Inherits AdvancedOperationsExercise


    Sub New(numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)

    End Sub

    ''' <summary>
    ''' Only Numbers(0) and Numbers(1) take part. The currency flag comes from the first factor, and
    ''' the decimal places are derived from the product itself rather than from the inputs.
    ''' </summary>
    Overrides Sub CalculateSolution()
        Dim num1, num2 As MyMath.Number
        num1 = NumberGroup.Numbers(0)
        num2 = NumberGroup.Numbers(1)
        NumberGroup.Solution.DecimalValue = num1.DecimalValue * num2.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.SetFormatting()
    End Sub

    Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        Me.Orientation = orientation
        ' Clearing first makes repeated calls rebuild the structure instead of appending duplicate
        ' components.
        Labels.Clear()
        Lines.Clear()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The insertion order is relied on later: numbers come before "answer", so
    ''' SetLocationTopVertical has already stacked every number when it reaches the answer.
    ''' "operand" comes after the numbers, so it takes the top of the last number.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim component As Components.XLabel
        Dim line As Components.XLine
        Dim i As Integer = 0

        For i = 0 To NumberGroup.Numbers.Count - 1
            component = New Components.XLabel
            component.Alignment = StringAlignment.Far
            Labels.Add(component, "number")
        Next

        component = New Components.XLabel
        component.Alignment = StringAlignment.Far
        Labels.Add(component, "answer")

        component = New Components.XLabel
        Labels.Add(component, "operand")

        line = New Components.XLine
        Lines.Add(line, "divider")

        line = New Components.XLine
        Lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' For two numbers, the label order is number, operand, number, equals, answer.
    ''' SetLocationLeftHorizontal places them left to right in exactly this collection order.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim component As Components.XLabel
        Dim line As Components.XLine
        Dim i As Integer = 0

        For i = 0 To NumberGroup.Numbers.Count - 1
            component = New Components.XLabel
            component.Alignment = StringAlignment.Far
            Labels.Add(component, "number")
            If i = NumberGroup.Numbers.Count - 1 Then
                component = New Components.XLabel
                component.Alignment = StringAlignment.Far
                Labels.Add(component, "equals")
            Else
                component = New Components.XLabel
                component.Alignment = StringAlignment.Far
                Labels.Add(component, "operand")
            End If
        Next

        component = New Components.XLabel
        component.Alignment = StringAlignment.Far
        Labels.Add(component, "answer")

        line = New Components.XLine
        Lines.Add(line, "answerLine")
    End Sub

    Public Overrides Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        Dim i As Integer
        Dim component As Components.XLabel
        Dim line As Components.XLine

        For Each component In Labels
            Select Case component.Key
                Case "number"
                    ' i counts only "number" labels, so the nth number label shows Numbers(n).
                    component.Text = NumberGroup.Numbers(i).FormattedValue
                    i += 1
                    component.Font = font
                    component.CalculateDimensions()
                    component.Color = color
                Case "operand"
                    component.Text = My.Resources.SymbolMultiplication
                    component.Font = font
                    component.Color = color
                    component.CalculateDimensions()
                Case "equals"
                    component.Text = My.Resources.SymbolEquivalent
                    component.Font = font
                    component.Color = color
                    component.CalculateDimensions()
                Case "answer"
                    component.Text = NumberGroup.Solution.FormattedValue
                    component.Font = font
                    ' The answer alone uses keyColor; ApplyKeyColorChange later changes just this
                    ' label.
                    component.Color = keyColor
                    component.CalculateDimensions()
            End Select
        Next
        For Each line In Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        Labels.Item("answer").Color = keyColor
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
        Dim i As Integer = 0
        Dim maxNumberWidth As Integer = 0
        Dim component As Components.XLabel
        For Each component In Labels
            If component.Key = "number" Then
                If i = 0 Then
                    maxNumberWidth = component.Width
                Else
                    ' Numbers after the first are drawn CurrencyAlignmentFactor further left, so
                    ' their width plus that shift must fit. For example, with a factor of 5, a
                    ' first width of 40 and a second width of 38: 38 > 35, so the maximum becomes
                    ' 43.
                    If component.Width > maxNumberWidth - CurrencyAlignmentFactor Then
                        maxNumberWidth = component.Width + CurrencyAlignmentFactor
                    End If
                End If
                i += 1
            End If
        Next

        For i = 0 To Labels.Count - 1
            If Labels.Item(i).Key = "number" Then
                If Labels.Item(i).Width > maxNumberWidth Then
                    maxNumberWidth = Labels.Item(i).Width
                End If
            End If
        Next
        ' Reserves room on the left for the multiplication sign beside the widest number.
        maxNumberWidth += Labels.Item("operand").Width
        InnerWidth = maxNumberWidth
        OuterWidth = maxNumberWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim totalWidth As Integer = 0

        For i = 0 To Labels.Count - 1
            totalWidth += Labels.Item(i).Width
            ' This 2-pixel gap per label matches the step used in SetLocationLeftHorizontal,
            ' including one after the last label.
            totalWidth += 2
        Next

        InnerWidth = totalWidth
        OuterWidth = totalWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim i As Integer = 0
        Dim totalHeight As Integer = 0

        For i = 0 To Labels.Count - 1
            If Labels.Item(i).Key = "number" Then
                totalHeight += Labels.Item(i).Height
            End If

        Next
        ' The +2 matches the gap SetLocationTopVertical leaves between the last number and the
        ' answer.
        totalHeight += Labels.Item("answer").Height + 2

        totalHeight += Lines("answerLine").Width

        InnerHeight = totalHeight
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim i As Integer = 0
        Dim totalHeight As Integer = 0

        ' In a horizontal layout every label shares one top, so the answer's height alone sets the
        ' height.
        totalHeight = Labels.Item("answer").Height

        InnerHeight = totalHeight
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        ' Base placement runs first, then the orientation-specific positions.
        MyBase.SetLocationLeft(left, columnWidth)
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(left As Integer)
        Dim component As Components.XLabel

        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        ' The answer and the numbers are right-aligned to the inner area's right edge, while the
        ' operand sits at its left edge.
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels.Item("answer").Width

        Dim i As Integer
        For Each component In Labels
            If component.Key = "number" Then
                If i = 0 Then
                    component.Left = left + ExerciseNumberingAreaWidth + InnerWidth - component.Width
                Else
                    ' Non-first numbers are shifted left by CurrencyAlignmentFactor, which is the
                    ' same shift CalculateInnerWidthVertical reserved.
                    component.Left = left + ExerciseNumberingAreaWidth + InnerWidth - component.Width - CurrencyAlignmentFactor
                End If
                i += 1
            End If
        Next

        Lines.Item("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines.Item("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
        Lines.Item("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines.Item("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub

    Private Sub SetLocationLeftHorizontal(left As Integer, columnwidth As Integer)
        Dim i As Integer = 0
        Dim component As Components.XLabel

        Dim cursor As Integer = left + ExerciseNumberingAreaWidth
        For Each component In Labels
            component.Left = cursor
            cursor += component.Width + 2
        Next

        Lines("answerLine").X1 = Labels("answer").Left
        ' The answer line runs from the answer's left edge to the right edge of the column, not
        ' just under the answer text.
        Lines("answerLine").X2 = left + columnwidth
    End Sub


    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical(top)
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    Private Sub SetLocationTopVertical(top As Integer)
        Dim i As Integer = 0
        Dim component As Components.XLabel
        Dim firstNumberTop As Integer
        Dim cursor As Integer = top

        For Each component In Labels
            Select Case component.Key
                Case "number"
                    component.Top = cursor
                    ' This is overwritten for each number, so when "operand" is reached it holds
                    ' the top of the last number.
                    firstNumberTop = cursor
                    cursor += component.Height
                Case "operand"
                    component.Top = firstNumberTop
                Case "answer"
                    ' Leaves a 2-pixel gap below the last number.
                    component.Top = cursor + 2
            End Select
        Next

        ' The divider sits 1 pixel above the answer; answerLine sits at its bottom edge.
        Lines.Item("divider").Y1 = Labels.Item("answer").Top - 1
        Lines.Item("divider").Y2 = Labels.Item("answer").Top - 1
        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height
    End Sub

    Private Sub SetLocationTopHorizontal(top As Integer)
        Dim i As Integer = 0
        Dim component As Components.XLabel

        For Each component In Labels
            component.Top = top
        Next

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Public Overrides Function Edit() As Boolean
        Using myEditor As New AdvancedMultiplicationEditor
        myEditor.GroupBox1.Text = ExerciseNumber.Text
        Dim i As Integer
        Dim myNumber As MyMath.Number
        For Each myNumber In NumberGroup.Numbers
            ' i starts at 0, pairing each number with the text box at the same index.
            myEditor.TextBoxArray(i).Text = CStr(myNumber.DecimalValue)
            myEditor.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Dim myResult As DialogResult = myEditor.ShowDialog()
        Dim input As Decimal

        ' The editor has already checked that every box parses as a Decimal when it closes with
        ' OK.
        If myResult = DialogResult.OK Then
            i = 0
            For Each myNumber In NumberGroup.Numbers
                If myEditor.TextBoxArray(i).Text <> String.Empty Then
                    input = CDec(myEditor.TextBoxArray(i).Text)
                    myNumber.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(input)
                    ' Currency numbers are forced to two decimal places. One- or zero-place inputs
                    ' are multiplied by 10 or 100, and longer inputs are rounded away from zero,
                    ' for example 4.567 to 4.57.
                    If myNumber.Currency Then
                        If myNumber.DecimalPlaces = 1 Then
                            input *= 10
                        End If
                        If myNumber.DecimalPlaces = 0 Then
                            input *= 100
                        End If
                        If myNumber.DecimalPlaces > 2 Then
                            input = Decimal.Round(input, 2, MidpointRounding.AwayFromZero)
                        End If
                        myNumber.DecimalPlaces = 2
                    End If
                    myNumber.GeneratedValue = MyMath.Utilities.RemoveDecimals(input)
                Else
                    myNumber.GeneratedValue = New Int64
                End If
                ' ModifiedValue is rebuilt from the new GeneratedValue so both stay consistent
                ' before reformatting.
                myNumber.ModifiedValue = New Decimal(myNumber.GeneratedValue)
                myNumber.SetDecimalFormatting()
                i += 1
            Next

            ' The factors changed, so the product and its formatting are recomputed; True tells
            ' the caller the exercise was modified.
            Me.CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim activity As AdvancedMultiplicationExercise = CType(MemberwiseClone(), AdvancedMultiplicationExercise)
        ' The shallow copy from MemberwiseClone is passed to the one-argument Clone overload, and
        ' its result is returned.
        activity = CType(Clone(activity), AdvancedMultiplicationExercise)
        Return activity
    End Function

End Class
