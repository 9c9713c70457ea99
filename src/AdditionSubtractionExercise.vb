' Builds, measures, places and draws an addition/subtraction exercise from a group of numbers,
' laid out either stacked (vertical) or inline (horizontal). CalculateSolution sums the numbers,
' using each one's type as its sign. RefreshStructureFormat rebuilds the keyed label and line
' collections for the current Orientation and sets their text, font and color. CalculateDimensions
' then sizes the exercise from those labels, SetLocationLeft and SetLocationTop place everything,
' and Draw paints it. Sizing must come before left placement, because vertical placement
' right-aligns against InnerWidth. Orientation, recorded by CreateStructure, selects every
' vertical or horizontal branch.
Option Explicit On
Option Strict On

Partial Public Class AdditionSubtractionExercise
    Inherits BasicOperationsExercise

    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

#Region "Solution"
    ''' <summary>
    ''' Subtraction numbers are subtracted, and Addition or any other type is added. For example, 12
    ''' (Addition), 5 (Subtraction) and 3 (Addition) give 12 - 5 + 3 = 10. Currency is copied from
    ''' the first number, so the group must hold at least one number.
    ''' </summary>
    Public Overrides Sub CalculateSolution()

        With NumberGroup

            ' The loop accumulates into this value, so without the reset a repeated call would add
            ' onto the previous result.
            .Solution.DecimalValue = 0
            For Each myNumber As MyMath.Number In .Numbers
                Select Case myNumber.NumberType
                    Case MyMath.NumberTypeEnumeration.Addition
                        .Solution.DecimalValue += myNumber.DecimalValue
                    Case MyMath.NumberTypeEnumeration.Subtraction
                        .Solution.DecimalValue -= myNumber.DecimalValue
                    Case Else
                        .Solution.DecimalValue += myNumber.DecimalValue
                End Select
            Next

            .Solution.Currency = .Numbers.Item(0).Currency
            .Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(.Solution.DecimalValue)

            ' Decimal padding is on only for the vertical layout. Currency, DecimalPlaces and
            ' DecimalPadding are all set before SetFormatting runs.
            If .VerticalOrientation = True Then
                .Solution.DecimalPadding = True
            Else
                .Solution.DecimalPadding = False
            End If
            .Solution.SetFormatting()

        End With

    End Sub

    ''' <summary>
    ''' Only records the orientation. The labels and lines are built later by
    ''' RefreshStructureFormat, which reads Orientation to choose a builder.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)

        Me.Orientation = orientation


    End Sub

#Region "Vertical"
    ''' <summary>
    ''' Stacked layout: each number gets a "value" label, followed by a "subtraction" operand label
    ''' only when that number is subtracted, since added numbers show no sign. For 12, 5
    ''' (Subtraction) and 3 the order is value, value, operand, value, then answer, divider and
    ''' answerLine. This order matters because RefreshStructureFormat fills value texts in
    ''' collection order, and SetLocationTopVertical puts each operand on the row of the value just
    ''' before it.
    ''' </summary>
    Private Sub CreateNewStructureVertical()

        Dim myLabel As Components.XLabel

        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            myLabel = New Components.XLabel
            myLabel.Alignment = StringAlignment.Far
            Labels.Add(myLabel, "value")
            Select Case NumberGroup.Numbers.Item(i).NumberType
                Case MyMath.NumberTypeEnumeration.Subtraction
                    myLabel = New Components.XLabel
                    myLabel.Alignment = StringAlignment.Far
                    myLabel.Tag1 = "subtraction"
                    Labels.Add(myLabel, "operand")
            End Select
        Next

        myLabel = New Components.XLabel
        myLabel.Alignment = StringAlignment.Far
        Labels.Add(myLabel, "answer")

        Dim myLine As Components.XLine

        myLine = New Components.XLine
        Lines.Add(myLine, "divider")

        myLine = New Components.XLine
        Lines.Add(myLine, "answerLine")


    End Sub
#End Region

#Region "Horizontal"
    ''' <summary>
    ''' Inline layout: after each value comes the sign of the next number, or "equals" after the
    ''' last one, then the answer. For 12, 5 (Subtraction) and 3 this gives 12 − 5 + 3 = answer. Any
    ''' next number that is not Addition gets the subtraction sign. The first number's own type is
    ''' never shown, and only an answerLine is created.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()

        Dim myLabel As Components.XLabel

        For i As Integer = 0 To NumberGroup.Numbers.Count - 1
            myLabel = New Components.XLabel
            myLabel.Alignment = StringAlignment.Far
            Labels.Add(myLabel, "value")
            If i = NumberGroup.Numbers.Count - 1 Then
                myLabel = New Components.XLabel
                myLabel.Alignment = StringAlignment.Far
                Labels.Add(myLabel, "equals")
            Else
                Select Case NumberGroup.Numbers.Item(i + 1).NumberType
                    Case MyMath.NumberTypeEnumeration.Addition
                        myLabel = New Components.XLabel
                        myLabel.Alignment = StringAlignment.Far
                        myLabel.Tag1 = "addition"
                        Labels.Add(myLabel, "operand")
                    Case Else
                        myLabel = New Components.XLabel
                        myLabel.Alignment = StringAlignment.Far
                        myLabel.Tag1 = "subtraction"
                        Labels.Add(myLabel, "operand")
                End Select
            End If
        Next

        myLabel = New Components.XLabel
        myLabel.Alignment = StringAlignment.Far
        Labels.Add(myLabel, "answer")

        Dim myLine As Components.XLine

        myLine = New Components.XLine
        Lines.Add(myLine, "answerLine")

    End Sub
#End Region

    ''' <summary>
    ''' Clears and rebuilds every label and line on each call, so it must run after Orientation and
    ''' the numbers are set and before CalculateDimensions, which reads the sizes measured here. The
    ''' counter starts at zero and walks Numbers in the same order the builders added the "value"
    ''' labels. The answer takes keyColor as both its color and its key color.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        Dim counter As Integer

        Labels.Clear()
        Lines.Clear()

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If


        For Each item As Components.XLabel In Labels
            Select Case item.Key
                Case "value"
                    item.Text = NumberGroup.Numbers.Item(counter).FormattedValue
                    counter += 1
                    item.Font = font
                    item.CalculateDimensions()
                    item.Color = color
                Case "operand"
                    If item.Tag1 = "subtraction" Then
                        item.Text = My.Resources.SymbolSubtraction
                    Else
                        item.Text = My.Resources.SymbolAddition
                    End If
                    item.Font = font
                    item.Color = color
                    item.CalculateDimensions()
                Case "equals"
                    item.Text = My.Resources.SymbolEquivalent
                    item.Font = font
                    item.Color = color
                    item.CalculateDimensions()
                Case "answer"
                    item.Text = NumberGroup.Solution.FormattedValue
                    item.Font = font
                    item.Color = keyColor
                    item.KeyColor = keyColor
                    item.CalculateDimensions()
            End Select
        Next

        ' Only the vertical layout has a divider. It follows the text color, while the answer line
        ' gets its color from SetAnswerLineOptions.
        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            For i As Integer = 0 To Lines.Count - 1
                If Lines.Item(i).Key = "divider" Then
                    Lines.Item("divider").Color = color
                End If
            Next
        End If


    End Sub

#End Region

#Region "KeyColorChange"
    ''' <summary>
    ''' Touches only the answer label, so the key color can change without rebuilding the structure.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)

        Labels.Item("answer").KeyColor = keyColor
        Labels.Item("answer").Color = keyColor

    End Sub
#End Region

#Region "AnswerLineOptions"

    ''' <summary>
    ''' The "answerLine" is looked up by key, so the structure must already be built; both builders
    ''' create it.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)

        Lines.Item("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        Lines.Item("answerLine").Color = answerLineOptions.MyAnswerLineColor
        Lines.Item("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        Lines.Item("answerLine").Width = answerLineOptions.MyAnswerLineWidth

    End Sub
#End Region

#Region "CalculateDimensions"
    ''' <summary>
    ''' Inner sizes exclude the numbering area, which OuterWidth adds back.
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

    ''' <summary>
    ''' Width is the widest value plus one operand width, because operands sit at the left edge and
    ''' values are right-aligned. For example, values 40 and 25 wide with a 10-wide sign give 50.
    ''' Only the first operand found is measured, and with no subtracted number the width is just
    ''' the widest value.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()

        Dim width As Integer
        Dim operandWidth As Integer
        Dim valueWidth As Integer

        For Each item As Components.XLabel In Labels
            If item.Key = "value" Then
                If item.Width > valueWidth Then valueWidth = item.Width
            End If
        Next


        For Each item As Components.XLabel In Labels
            If item.Key = "operand" Then
                operandWidth = item.Width
                Exit For
            End If
        Next

        width = valueWidth + operandWidth

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Each label adds its width plus a 2-unit gap, the same step SetLocationLeftHorizontal uses.
    ''' Seven labels of width 10 give 84.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim counter As Integer = 0
        Dim width As Integer = 0

        For counter = 0 To Labels.Count - 1
            width += Labels.Item(counter).Width
            width += 2
        Next

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' Stacks the value heights, then adds the answer with the same 2-unit gap
    ''' SetLocationTopVertical leaves, plus the answer line width. Operands add nothing because they
    ''' share their value's row.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()

        Dim counter As Integer = 0
        Dim height As Integer = 0

        For counter = 0 To Labels.Count - 1
            If Labels.Item(counter).Key = "value" Then
                height = height + Labels.Item(counter).Height
            End If
        Next

        height = height + Labels.Item("answer").Height + 2
        height = height + Lines.Item("answerLine").Width

        InnerHeight = height

    End Sub

    ''' <summary>
    ''' Everything sits on one row, so the answer label's height is the whole height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        Dim height As Integer = 0

        height = Labels.Item("answer").Height

        InnerHeight = height

    End Sub
#End Region

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)

        Me.Left = left

        ' Right-aligns the exercise number within the numbering width.
        ExerciseNumber.Left = left + ExerciseNumberingWidth - ExerciseNumber.Width

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If


    End Sub

    ''' <summary>
    ''' Values and the answer are right-aligned to the inner area's right edge, so numbers of
    ''' different widths end in the same column, while operands sit at its left edge. Both lines
    ''' span the full InnerWidth, so CalculateDimensions must run first.
    ''' </summary>
    Private Sub SetLocationLeftVertical(left As Integer)

        For Each item As Components.XLabel In Labels
            Select Case item.Key
                Case "value"
                    item.Left = left + ExerciseNumberingAreaWidth + InnerWidth - item.Width
                Case "answer"
                    item.Left = left + ExerciseNumberingAreaWidth + InnerWidth - item.Width
                Case "operand"
                    item.Left = left + ExerciseNumberingAreaWidth
                Case Else
                    item.Left = left + ExerciseNumberingAreaWidth + InnerWidth - item.Width
            End Select
        Next

        Lines.Item("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines.Item("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
        Lines.Item("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines.Item("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth

    End Sub

    ''' <summary>
    ''' Places labels left to right in build order with a 2-unit gap. The answer line starts at the
    ''' answer and runs to the column's right edge rather than to the end of the answer.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(left As Integer, columnWidth As Integer)

        Dim tempLeft As Integer = left + ExerciseNumberingAreaWidth

        For Each item As Components.XLabel In Labels
            item.Left = tempLeft
            tempLeft += item.Width + 2
        Next

        Lines.Item("answerLine").X1 = Labels.Item("answer").Left
        Lines.Item("answerLine").X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        Me.Top = top

        ExerciseNumber.Top = Me.Top


        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            SetLocationTopVertical()
        Else
            SetLocationTopHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' Each value starts a new row and moves tempTop down by its height, and an operand takes the
    ''' top of the value built just before it. The answer sits 2 below the last row, with the
    ''' divider 1 above the answer and the answer line along its bottom. Label heights must already
    ''' be measured.
    ''' </summary>
    Private Sub SetLocationTopVertical()

        Dim myLabel As Components.XLabel
        Dim tempTop As Integer = Me.Top
        Dim valueTop As Integer = 0

        For Each myLabel In Labels
            Select Case myLabel.Key
                Case "value"
                    myLabel.Top = tempTop
                    valueTop = tempTop
                    tempTop = tempTop + myLabel.Height
                Case "answer"
                    myLabel.Top = tempTop + 2
                Case "operand"
                    myLabel.Top = valueTop
            End Select
        Next

        Lines.Item("divider").Y1 = Labels.Item("answer").Top - 1
        Lines.Item("divider").Y2 = Labels.Item("answer").Top - 1
        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height

    End Sub

    ''' <summary>
    ''' All labels share the exercise's top, and the answer line runs along the answer's bottom.
    ''' </summary>
    Private Sub SetLocationTopHorizontal()

        Dim myLabel As Components.XLabel

        For Each myLabel In Labels
            myLabel.Top = Top
        Next

        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height

    End Sub

#Region "Edit"

    ''' <summary>
    ''' Text boxes are filled by position, one per number, with subtracted numbers shown negated. On
    ''' OK, a negative entry makes the number Subtraction and stores its absolute value, so entering
    ''' -7 stores 7 as Subtraction. A non-negative entry makes it Addition, and an empty box stores
    ''' 0 without changing the type. ModifiedValue is then copied from GeneratedValue. The solution
    ''' is recalculated and True returned, but the labels are not refreshed here. Cancel returns
    ''' False and leaves the numbers unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        Using myEditor As New AdditionSubtractionEditor

        myEditor.GroupBox1.Text = ExerciseNumber.Text

        Dim counter As Integer

        For Each myNumber As MyMath.Number In NumberGroup.Numbers
            If myNumber.NumberType = MyMath.NumberTypeEnumeration.Subtraction Then
                myEditor.TextBoxArray(counter).Text = CStr(-myNumber.DecimalValue)
            Else
                myEditor.TextBoxArray(counter).Text = CStr(myNumber.DecimalValue)
            End If
            myEditor.TextBoxArray(counter).Enabled = True
            counter += 1
        Next

        Dim myResult As DialogResult
        Dim mynewValue As Decimal

        myResult = myEditor.ShowDialog()

        If myResult = DialogResult.OK Then
            counter = 0
            For Each myNumber As MyMath.Number In NumberGroup.Numbers
                If myEditor.TextBoxArray(counter).Text <> String.Empty Then
                    mynewValue = CDec(myEditor.TextBoxArray(counter).Text)
                    If mynewValue < 0 Then
                        myNumber.NumberType = MyMath.NumberTypeEnumeration.Subtraction
                        myNumber.GeneratedValue = MyMath.Utilities.RemoveDecimals(-mynewValue)
                    Else
                        myNumber.NumberType = MyMath.NumberTypeEnumeration.Addition
                        myNumber.GeneratedValue = MyMath.Utilities.RemoveDecimals(mynewValue)
                    End If
                Else
                    myNumber.GeneratedValue = 0
                End If
                myNumber.ModifiedValue = CDec(myNumber.GeneratedValue)
                myNumber.SetDecimalFormatting()
                counter += 1
            Next

            CalculateSolution()
            Return True
        Else
            Return False
        End If
        End Using

    End Function
#End Region

    ''' <summary>
    ''' The answer label is drawn only when drawKey is set, so the same exercise can be printed with
    ''' or without its result. Lines are drawn only when Visible.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each myLabel As Components.XLabel In Labels
            If myLabel.Key = "answer" Then
                If drawKey = True Then
                    myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                myLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        For Each myLine As Components.XLine In Lines
            If myLine.Visible = True Then
                myLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next


    End Sub


#Region "IDisplayElement"

    ''' <summary>
    ''' MemberwiseClone makes a shallow field copy, which is then passed to the Clone overload that
    ''' takes an object.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim myClone As AdditionSubtractionExercise
        myClone = CType(Me.MemberwiseClone(), AdditionSubtractionExercise)
        myClone = CType(Clone(myClone), AdditionSubtractionExercise)

        Return myClone

    End Function

#End Region

End Class
