' Division exercise that takes a dividend and a divisor from its number group, computes a rounded
' quotient, and lays it out as a horizontal equation or as a vertical division bracket. For the
' vertical form, a workspace setting chooses between two arrangements. CreateStructure builds
' keyed labels and lines, and RefreshStructureFormat fills in their text, font and colour and
' measures them. CalculateDimensions turns those measurements into inner and outer sizes, and
' SetLocationLeft and SetLocationTop then place every piece using those sizes. Each step looks up
' pieces by keys created earlier, so the calls must run in this order. Edit passes both numbers
' through AdvancedDivisionEditor and recomputes the solution.
Imports System.Math
Imports ZallaLor.MathResourceStudio6.MyMath.Utilities
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations

Public Class AdvancedDivisionExercise
    Inherits AdvancedOperationsExercise

    '//variables
    Private _roundAnswer As DecimalRoundingEnumeration
    ''' <summary>
    ''' Sets the precision of the quotient; CalculateSolution turns its underlying value into a
    ''' digit count by adding one, and the constructor defaults it to RoundTo2.
    ''' </summary>
    Public Property RoundAnswer() As DecimalRoundingEnumeration
        Get
            Return _roundAnswer
        End Get
        Set(ByVal value As DecimalRoundingEnumeration)
            _roundAnswer = value
        End Set
    End Property

#Region "New"
    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
        _roundAnswer = DecimalRoundingEnumeration.RoundTo2
    End Sub
#End Region

#Region "Solution"
    Public Overrides Sub CalculateSolution()
        ' Numbers(0) is the dividend and Numbers(1) the divisor, matching the editor's box order
        ' and the labels set in RefreshStructureFormat.
        Dim numerator As Number = Me.NumberGroup.Numbers(0)
        Dim denominator As Number = Me.NumberGroup.Numbers(1)

        ' Decimal places are the enumeration's underlying value plus one, so an underlying value
        ' of 1 gives 2 places; the enumeration's member values must line up with this.
        Dim temp As Integer = Me.RoundAnswer + 1

        ' A zero divisor yields a solution of 0 instead of raising a DivideByZeroException.
        If denominator.DecimalValue = 0 Then
            Me.NumberGroup.Solution.DecimalValue = 0
        Else
            Me.NumberGroup.Solution.DecimalValue = numerator.DecimalValue / denominator.DecimalValue
            ' Halves round away from zero, so with 2 places 10 / 3 = 3.333… gives 3.33 and 1 / 8 =
            ' 0.125 gives 0.13, not the banker's 0.12.
            Me.NumberGroup.Solution.DecimalValue = Round(Me.NumberGroup.Solution.DecimalValue, temp, MidpointRounding.AwayFromZero)
        End If

        Me.NumberGroup.Solution.DecimalPlaces = temp
        ' The solution takes the dividend's currency flag, not the divisor's.
        Me.NumberGroup.Solution.Currency = Me.NumberGroup.Numbers(0).Currency
        Me.NumberGroup.Solution.DecimalPadding = False
        Me.NumberGroup.Solution.SetFormatting()
    End Sub
#End Region

#Region "Structure Creation"
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        Me.Orientation = orientation

        ' Both collections are cleared so that a second call, for example after a change of
        ' orientation, rebuilds the layout instead of adding duplicate keys.
        Labels.Clear()
        Lines.Clear()

        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The vertical layout uses three right-aligned labels (divisor, dividend and answer) and one
    ''' "divider" line in the "division" style. The horizontal-only keys "operand", "equals" and
    ''' "answerLine" are not created here.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim label As XLabel

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "divisor", "number")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "dividend", "number")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")


        Dim line As XLine

        line = New XLine
        line.Style = "division"
        Me.Lines.Add(line, "divider")
    End Sub

    ''' <summary>
    ''' Labels are added in reading order: dividend, operand, divisor, equals, answer.
    ''' SetLocationLeftHorizontal places them in the same sequence, and here the line is keyed
    ''' "answerLine", not "divider".
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim label As XLabel

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "dividend", "number")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "operand")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "divisor", "number")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "equals")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")


        Dim line As XLine

        line = New XLine
        Me.Lines.Add(line, "answerLine")
    End Sub
#End Region

#Region "Formatting"
    ''' <summary>
    ''' Must run before CalculateDimensions, because it sets each label's text and font and calls
    ''' the label's CalculateDimensions, which gives the widths and heights the layout uses. The
    ''' answer is drawn in keyColor, while every other label and all lines use color.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim counter As Integer
        Dim label As XLabel

        'Top Number
        label = Me.Labels("divisor")
        label.Text = Me.NumberGroup.Numbers(1).FormattedValue
        counter += 1
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        'Bottom Number
        label = Me.Labels("dividend")
        label.Text = Me.NumberGroup.Numbers(0).FormattedValue
        counter += 1
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        ' The operand and equals labels exist only in the horizontal structure, so they are
        ' handled only in that orientation.
        If Me.Orientation = OrientationEnumeration.Horizontal Then
            label = Me.Labels("operand")
            label.Text = GetHorizontalDivisionFormat()
            label.Font = font
            label.Color = color
            label.CalculateDimensions()

            'Equals Sign
            label = Me.Labels("equals")
            label.Text = My.Resources.SymbolEquivalent
            label.Font = font
            label.Color = color
            label.CalculateDimensions()
        End If

        'Answer
        label = Me.Labels("answer")
        label.Text = Me.NumberGroup.Solution.FormattedValue
        label.Font = font
        label.Color = keyColor
        label.CalculateDimensions()

        Dim line As XLine
        For Each line In Lines
            line.Color = color
        Next
    End Sub

    'Change the font color of the keys only.
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the answer label is recoloured; its text and size stay as they are.
        Me.Labels("answer").Color = keyColor
    End Sub

#End Region

#Region "Dimensions"
    ''' <summary>
    ''' Reads the label sizes measured in RefreshStructureFormat and sets the InnerWidth, OuterWidth
    ''' and InnerHeight that the SetLocation methods then use.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            Me.CalculateInnerWidthVertical()
            Me.CalculateInnerHeightVertical()
        Else
            Me.CalculateInnerWidthHorizontal()
            Me.CalculateInnerHeightHorizontal()
        End If
    End Sub

    Private Sub CalculateInnerWidthVertical()
        Dim width As Integer = 0

        ' The dividend and answer share a column as wide as the wider of the two, and the divisor
        ' sits to its left with a 4-pixel gap. For example, dividend 40, answer 30 and divisor 20
        ' give an InnerWidth of 64, and OuterWidth adds the numbering area to that.
        If Labels("dividend").Width >= Labels("answer").Width Then
            width = Labels("dividend").Width
        Else
            width = Labels("answer").Width
        End If

        width += Labels("divisor").Width + 4

        Me.InnerWidth = width
        Me.OuterWidth = width + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim columnWidth As Integer = 0
        Dim counter As Integer

        ' Each label adds its width plus a 2-pixel gap, the same spacing SetLocationLeftHorizontal
        ' uses, so widths 30, 10, 20, 10 and 25 give 95 + 10 = 105.
        For counter = 0 To Labels.Count - 1
            columnWidth += Labels(counter).Width
            columnWidth += 2
        Next

        Me.InnerWidth = columnWidth
        Me.OuterWidth = columnWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer = 0

        ' The divisor shares the dividend's row, so only the answer row and the dividend row
        ' stack, plus 2 pixels.
        height = Labels("answer").Height + Labels("dividend").Height + 2

        Me.InnerHeight = height
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0

        ' All labels sit on one row, so the answer's height is taken as the whole exercise's
        ' height.
        height = Labels("answer").Height

        Me.InnerHeight = height
    End Sub
#End Region

#Region "Location"
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' Base positioning runs first; a VerticalDivisionFormat of 0 picks the standard bracket
        ' arrangement and any other value picks the alternative one.
        MyBase.SetLocationLeft(left, columnWidth)

        If Me.Orientation = OrientationEnumeration.Vertical Then
            If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                SetLocationLeftVertical(left)
            Else
                SetLocationLeftVerticalNonStandard(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Dim label As XLabel
        Dim line As XLine

        ' The wider of dividend and answer is right-aligned to the inner area's right edge, and
        ' the other takes the same left edge. Continuing the width example with left 100 and a
        ' numbering area of 20, the dividend's left is 100 + 20 + 64 - 40 = 144.
        If Me.Labels("dividend").Width >= Me.Labels("answer").Width Then
            'dividend
            label = Me.Labels("dividend")
            label.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width

            'answer
            label = Me.Labels("answer")
            label.Left = Me.Labels("dividend").Left
        Else
            'answer
            label = Me.Labels("answer")
            label.Left = left + Me.ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width

            'dividend
            label = Me.Labels("dividend")
            label.Left = Me.Labels("answer").Left
        End If

        'divisor
        label = Me.Labels("divisor")
        ' The 4-pixel gap mirrors the width calculation, so the divisor starts at 144 - 20 - 4 =
        ' 120, which is exactly left plus the numbering area.
        label.Left = Me.Labels("dividend").Left - label.Width - 4

        line = Me.Lines("divider")
        ' The bracket starts 2 pixels left of the dividend, inside the divisor gap, and ends at
        ' the dividend's right edge.
        line.X1 = Me.Labels("dividend").Left - 2
        line.X2 = Me.Labels("dividend").Left + Me.Labels("dividend").Width

    End Sub

    ''' <summary>
    ''' In the alternative arrangement the dividend sits at the left and the divisor 2 pixels to its
    ''' right, with the answer under the divisor. The line runs from the divisor's left edge across
    ''' the wider of divisor and answer.
    ''' </summary>
    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
        'dividend
        MyBase.Labels("dividend").Left = left + Me.ExerciseNumberingAreaWidth

        'divisor
        MyBase.Labels("divisor").Left = MyBase.Labels("dividend").Left + MyBase.Labels("dividend").Width + 2

        'answer
        MyBase.Labels("answer").Left = Me.Labels("divisor").Left

        'Line
        Dim maxWidth As Integer

        If MyBase.Labels("answer").Width > MyBase.Labels("divisor").Width Then
            maxWidth = MyBase.Labels("answer").Width
        Else
            maxWidth = MyBase.Labels("divisor").Width
        End If
        MyBase.Lines("divider").X1 = MyBase.Labels("divisor").Left
        MyBase.Lines("divider").X2 = MyBase.Labels("divisor").Left + maxWidth
    End Sub


    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        ' Each label is placed after the previous one with a 2-pixel gap, advancing a running
        ' position in equation order.
        Dim position As Integer = left + Me.ExerciseNumberingAreaWidth
        Dim label As XLabel
        Dim line As XLine

        'dividend
        label = MyBase.Labels("dividend")
        label.Left = position
        position += label.Width + 2

        'divide/times/plus/minus sign
        label = MyBase.Labels("operand")
        label.Left = position
        position += label.Width + 2

        'divisor
        label = MyBase.Labels("divisor")
        label.Left = position
        position += label.Width + 2

        'Equals Sign
        label = MyBase.Labels("equals")
        label.Left = position
        position += label.Width + 2

        'answer
        label = MyBase.Labels("answer")
        label.Left = position
        position += label.Width + 2

        'Divider Line
        line = Me.Lines("answerLine")
        line.X1 = Me.Labels("answer").Left
        ' The answer line runs from the answer's left edge to the end of the column, not to the
        ' answer's right edge.
        line.X2 = left + columnWidth
    End Sub


    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Me.Orientation = OrientationEnumeration.Vertical Then
            If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' The answer goes on the first row, and the divisor and dividend share the row below it,
    ''' offset by the answer's height.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim position As Integer = top
        Dim label As XLabel
        Dim line As XLine

        'answer
        label = MyBase.Labels("answer")
        label.Top = Me.Top
        position += label.Height

        'divisor
        label = Me.Labels("divisor")
        label.Top = position

        'dividend
        label = Me.Labels("dividend")
        label.Top = position

        line = Me.Lines("divider")
        ' The bracket sits 1 pixel above the dividend, and its arm scales with the dividend's
        ' height, so a 20-pixel label gives an arm 16 pixels high and 2 deep.
        line.Y1 = Me.Labels("dividend").Top - 1
        line.Y2 = Me.Labels("dividend").Top - 1
        line.ArmHeight = CInt(Me.Labels("dividend").Height * 0.8)
        line.ArmDepth = CInt(Me.Labels("dividend").Height * 0.1)

    End Sub

    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)
        'top
        MyBase.Labels("dividend").Top = top
        MyBase.Labels("divisor").Top = top
        ' The answer row goes under the divisor, and the line just above it separates the rows;
        ' ArmDepth is not set in this arrangement.
        MyBase.Labels("answer").Top = top + MyBase.Labels("divisor").Height

        'line
        Me.Lines("divider").Y1 = Me.Labels("answer").Top - 1
        Me.Lines("divider").Y2 = Me.Labels("answer").Top - 1
        Me.Lines("divider").ArmHeight = CInt(Me.Labels("divisor").Height * 0.8)
    End Sub


    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        Dim label As XLabel
        Dim line As XLine

        'Top
        MyBase.Top = top

        'Labels
        For Each label In Labels
            ' Every label shares the given top, and the answer line is then laid along the
            ' answer's bottom edge.
            label.Top = top
        Next

        'Line
        line = Me.Lines("answerLine")
        line.Y1 = MyBase.Labels("answer").Top + MyBase.Labels("answer").Height
        line.Y2 = MyBase.Labels("answer").Top + MyBase.Labels("answer").Height
    End Sub
#End Region

#Region "Editing"
    ''' <summary>
    ''' Returns True only when the editor closes with OK, after both numbers are written back and
    ''' the solution is recalculated; otherwise the numbers are left unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim number As Number
        Dim counter As Integer
        Dim decimalValue As Decimal
        Dim result As DialogResult
        Using editor As New AdvancedDivisionEditor

        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        ' Numbers are copied into the editor's boxes by index, so the group must not hold more
        ' numbers than the editor's two boxes.
        For Each number In Me.NumberGroup.Numbers
            editor.TextBoxArray(counter).Text = number.DecimalValue
            editor.TextBoxArray(counter).Enabled = True
            counter += 1
        Next

        result = editor.ShowDialog()

        If result = DialogResult.OK Then
            'Store the Inputs back
            counter = 0
            For Each number In Me.NumberGroup.Numbers
                If editor.TextBoxArray(counter).Text <> String.Empty Then
                    ' CDec cannot fail here because the editor refuses an OK close unless every
                    ' box parses as a Decimal.
                    decimalValue = CDec(editor.TextBoxArray(counter).Text)
                    number.DecimalPlaces = GetNumberOfDecimalPlaces(decimalValue)

                    ' Currency values are forced to two decimal places. For example, 5 (0 places)
                    ' becomes 500, 5.5 (1 place) becomes 55, and 5.255 rounds away from zero to
                    ' 5.26, with DecimalPlaces set to 2 in each case before RemoveDecimals runs.
                    If number.Currency = True Then
                        If number.DecimalPlaces = 1 Then decimalValue *= 10
                        If number.DecimalPlaces = 0 Then decimalValue *= 100
                        If number.DecimalPlaces > 2 Then decimalValue = Decimal.Round(decimalValue, 2, MidpointRounding.AwayFromZero)
                        number.DecimalPlaces = 2
                    End If

                    number.GeneratedValue = MyMath.Utilities.RemoveDecimals(decimalValue)
                Else
                    number.GeneratedValue = 0
                End If

                ' ModifiedValue is reset to the new generated value before the decimal formatting
                ' is rebuilt.
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()
                counter += 1
            Next

            'Calculate Answer
            Me.CalculateSolution()

            Return True
        Else
            Return False
        End If
        End Using
    End Function
#End Region

#Region "Clone"
    Public Overrides Function Clone() As Object
        ' MemberwiseClone makes a shallow copy, which is passed to the one-argument Clone
        ' overload, and that overload's result is returned.
        Dim newExercise = DirectCast(MemberwiseClone(), AdvancedDivisionExercise)
        newExercise = DirectCast(Clone(newExercise), AdvancedDivisionExercise)
        Return newExercise
    End Function
#End Region

End Class
