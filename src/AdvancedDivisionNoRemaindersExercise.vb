' Builds and lays out a division exercise in which the shown dividend is rewritten so that it
' divides evenly by the divisor. CalculateSolution takes the truncated quotient of the first two
' numbers and replaces the dividend's shown value with quotient times divisor. CreateStructure
' builds the keyed labels and lines for the chosen orientation. RefreshStructureFormat then fills
' in their text and measures them, CalculateDimensions sizes the exercise from those measurements,
' and SetLocationLeft and SetLocationTop place everything. Edit reloads values from a dialog and
' recomputes the solution.
Option Explicit On
Option Strict On

Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' Expects NumberGroup.Numbers to hold the dividend at index 0 and the divisor at index 1, and
''' Solution to hold the whole-number quotient.
''' </summary>
Public Class AdvancedDivisionNoRemaindersExercise : Inherits AdvancedOperationsExercise

#Region " Constructors "

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

#End Region

#Region " Numbers "

    ''' <summary>
    ''' Example: dividend 100 and divisor 7 give 100 / 7 = 14.2857, which truncates to 14. The
    ''' dividend's ModifiedValue then becomes 14 × 7 = 98, so the exercise reads 98 ÷ 7 = 14.
    ''' Truncate drops the fraction toward zero, so -100 ÷ 7 gives -14 and a shown dividend of -98.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim dividend As Number = NumberGroup.Numbers.Item(0)
        Dim divisor As Number = NumberGroup.Numbers.Item(1)

        'Check for divisor of zero.
        If divisor.DecimalValue = 0 Then
            ' A zero divisor gives a solution of 0, so the adjusted dividend below also becomes 0
            ' × 0 = 0, and the Decimal division, which would throw, is never reached.
            NumberGroup.Solution.DecimalValue = 0
        Else
            'Calculate solution.
            NumberGroup.Solution.DecimalValue = Decimal.Truncate(dividend.DecimalValue / divisor.DecimalValue)
        End If

        'Adjust dividend so the division leaves no remainder.
        NumberGroup.Numbers.Item(0).ModifiedValue = Me.NumberGroup.Solution.DecimalValue * Me.NumberGroup.Numbers.Item(1).DecimalValue
        ' The adjusted dividend is formatted as a plain decimal, not currency, whatever its
        ' earlier setting. SetDecimalFormatting runs after these flags so that it sees them.
        Me.NumberGroup.Numbers.Item(0).DecimalPadding = True
        Me.NumberGroup.Numbers.Item(0).Currency = False
        Me.NumberGroup.Numbers.Item(0).SetDecimalFormatting()

        ' Formatting comes after the value is final, so RefreshStructureFormat reads the truncated
        ' quotient.
        Me.NumberGroup.Solution.SetFormatting()
    End Sub

#End Region

#Region " Structure "

    ''' <summary>
    ''' Clearing both collections first means a repeated call, for example after an orientation
    ''' change, rebuilds the structure instead of appending to the previous set.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        'Set orientation.
        Me.Orientation = orientation

        'Reset workspace.
        Labels.Clear()
        Lines.Clear()

        'Create structure.
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' The vertical layout has no operand or equals labels, so code that reads those keys must run
    ''' only for horizontal orientation, as RefreshStructureFormat checks.
    ''' </summary>
    Private Sub CreateNewStructureVertical()

        'Create labels.
        Dim labelItem As XLabel

        labelItem = New XLabel
        labelItem.Alignment = StringAlignment.Far
        Labels.Add(labelItem, "divisor", "number")

        labelItem = New XLabel
        labelItem.Alignment = StringAlignment.Far
        Labels.Add(labelItem, "dividend", "number")

        labelItem = New XLabel
        labelItem.Alignment = StringAlignment.Far
        Labels.Add(labelItem, "answer")


        'Create lines.
        Dim lineItem As XLine

        lineItem = New XLine
        lineItem.Style = "division"
        Lines.Add(lineItem, "divider")

    End Sub

    ''' <summary>
    ''' Reads as dividend ÷ divisor = answer on one row, with an unstyled line under the answer.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()

        'Create labels.
        Dim labelItem As XLabel

        labelItem = New XLabel
        labelItem.Alignment = StringAlignment.Far
        Labels.Add(labelItem, "dividend", "number")

        labelItem = New XLabel
        labelItem.Alignment = StringAlignment.Far
        Labels.Add(labelItem, "operand")

        labelItem = New XLabel
        labelItem.Alignment = StringAlignment.Far
        Labels.Add(labelItem, "divisor", "number")

        labelItem = New XLabel
        labelItem.Alignment = StringAlignment.Far
        Labels.Add(labelItem, "equals")

        labelItem = New XLabel
        labelItem.Alignment = StringAlignment.Far
        Labels.Add(labelItem, "answer")


        'Create lines.
        Dim lineItem As XLine

        lineItem = New XLine
        Lines.Add(lineItem, "answerLine")

    End Sub

    ''' <summary>
    ''' Sets each label's text from the current numbers and measures it with the given font. Only
    ''' the answer uses keyColor, which ApplyKeyColorChange can later swap without re-measuring.
    ''' Call this after CalculateSolution so the texts are current, and before CalculateDimensions,
    ''' which reads the measured sizes.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim i As Integer

        'Divisor
        Dim labelItem As XLabel = Labels("divisor")

        labelItem.Text = NumberGroup.Numbers.Item(1).FormattedValue

        i += 1
        labelItem.Font = font
        labelItem.Color = color
        labelItem.CalculateDimensions()

        'Dividend
        labelItem = Labels("dividend")

        labelItem.Text = NumberGroup.Numbers.Item(0).FormattedValue

        i += 1
        labelItem.Font = font
        labelItem.Color = color
        labelItem.CalculateDimensions()

        'Division sign.
        If Me.Orientation = OrientationEnumeration.Horizontal Then
            labelItem = Labels("operand")

            labelItem.Text = Utilities.GetHorizontalDivisionFormat()
            labelItem.Font = font
            labelItem.Color = color
            labelItem.CalculateDimensions()

            'Equals sign.
            labelItem = Labels("equals")

            labelItem.Text = My.Resources.SymbolEquivalent
            labelItem.Font = font
            labelItem.Color = color
            labelItem.CalculateDimensions()
        End If

        'Solution.
        labelItem = Labels("answer")

        labelItem.Text = NumberGroup.Solution.FormattedValue

        labelItem.Font = font
        labelItem.Color = keyColor
        labelItem.CalculateDimensions()


        Dim lineItem As XLine

        ' Lines have no text to measure, so only their color is refreshed here; their coordinates
        ' come from the SetLocation methods.
        For Each lineItem In Lines
            lineItem.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        Labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Must run before SetLocationLeft, because standard vertical placement right-aligns against
    ''' InnerWidth.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Takes the wider of dividend and answer, then adds the divisor and a 4-unit gap. Example:
    ''' dividend 40, answer 20 and divisor 15 give 40 + 15 + 4 = 59; OuterWidth adds the numbering
    ''' area.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim width As Integer = 0

        If Labels("dividend").Width >= Labels("answer").Width Then
            width = Labels("dividend").Width
        Else
            width = Labels("answer").Width
        End If
        width += Labels("divisor").Width + 4

        Me.InnerWidth = width
        Me.OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Adds each label's width plus 2 for every label, including the last. Five labels of width 10
    ''' give 5 × 12 = 60.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim width As Integer = 0

        For i = 0 To Me.Labels.Count - 1
            width += Me.Labels(i).Width
            width += 2
        Next i

        Me.InnerWidth = width
        Me.OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The answer sits above the dividend with 2 units between them. The divisor shares the
    ''' dividend's row, so its height is not added.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer = 0

        height = Labels("answer").Height + Labels("dividend").Height + 2

        Me.InnerHeight = height
    End Sub

    ''' <summary>
    ''' All labels share one row, and the answer's height is used as the row height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0

        height = Labels("answer").Height

        Me.InnerHeight = height
    End Sub

    ''' <summary>
    ''' The vertical arrangement follows the application-wide VerticalDivisionFormat setting, and
    ''' SetLocationTop branches on the same setting, so both must agree.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        If Me.Orientation = OrientationEnumeration.Vertical Then
            'Vertical with short division.
            If FormWorkspace.AppSettings.VerticalDivisionFormat = VerticalDivisionEnum.Standard Then
                SetLocationLeftVertical(left)

                'Vertical with non standard format.
            Else
                SetLocationLeftVerticalNonStandard(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Right-aligns the wider of dividend and answer against the inner area and gives the narrower
    ''' one the same left edge. Example: left 0, numbering width 30, InnerWidth 59 and dividend
    ''' width 40 give a dividend left of 30 + 59 - 40 = 49, so the divisor sits at 49 - 15 - 4 = 30.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)

        Dim labelItem As XLabel
        Dim lineItem As XLine

        'Place numbers according to longest.
        If Labels("dividend").Width >= Labels("answer").Width Then
            labelItem = Labels("dividend")
            labelItem.Left = left + ExerciseNumberingAreaWidth + InnerWidth - labelItem.Width

            labelItem = Labels("answer")
            labelItem.Left = Labels("dividend").Left
        Else
            labelItem = Labels("answer")
            labelItem.Left = left + ExerciseNumberingAreaWidth + InnerWidth - labelItem.Width

            labelItem = Labels("dividend")
            labelItem.Left = Labels("answer").Left
        End If

        labelItem = Labels("divisor")
        labelItem.Left = Labels("dividend").Left - labelItem.Width - 4

        ' The divider starts 2 units left of the dividend, inside the 4-unit gap, and ends at the
        ' dividend's right edge.
        lineItem = Lines.Item("divider")
        lineItem.X1 = Labels("dividend").Left - 2
        lineItem.X2 = Labels("dividend").Left + Labels("dividend").Width
    End Sub

    ''' <summary>
    ''' Places the dividend first, then the divisor 2 units to its right, with the answer directly
    ''' below the divisor. The divider spans whichever of divisor and answer is wider. InnerWidth is
    ''' not used in this arrangement.
    ''' </summary>
    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)

        Dim maxWidth As Integer

        Labels("dividend").Left = left + ExerciseNumberingAreaWidth
        Labels("divisor").Left = Labels("dividend").Left + Labels("dividend").Width + 2
        Labels("answer").Left = Labels("divisor").Left

        If Labels("answer").Width > Labels("divisor").Width Then
            maxWidth = Labels("answer").Width
        Else
            maxWidth = Labels("divisor").Width
        End If

        Lines.Item("divider").X1 = Labels("divisor").Left
        Lines.Item("divider").X2 = Labels("divisor").Left + maxWidth
    End Sub

    ''' <summary>
    ''' Works left to right, advancing xLeft by each label's width plus a 2-unit gap. The answer
    ''' line runs from the answer's left edge to left + columnWidth, the right edge of the column,
    ''' so it can extend past the answer text.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim labelItem As XLabel

        Dim xLeft As Integer = left + ExerciseNumberingAreaWidth
        labelItem = Labels("dividend")
        labelItem.Left = xLeft

        xLeft += labelItem.Width + 2
        labelItem = Labels("operand")
        labelItem.Left = xLeft

        xLeft += labelItem.Width + 2
        labelItem = Labels("divisor")
        labelItem.Left = xLeft

        xLeft += labelItem.Width + 2
        labelItem = Labels("equals")
        labelItem.Left = xLeft

        xLeft += labelItem.Width + 2
        labelItem = Labels("answer")
        labelItem.Left = xLeft

        xLeft += labelItem.Width + 2

        Lines.Item("answerLine").X1 = Labels("answer").Left
        Lines.Item("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Me.Orientation = OrientationEnumeration.Vertical Then

            If FormWorkspace.AppSettings.VerticalDivisionFormat = VerticalDivisionEnum.Standard Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    ''' <summary>
    ''' The answer takes the first row at Me.Top, set by the base call, and the divisor and dividend
    ''' share the next row. The divider sits 1 unit above the dividend, with an arm 80% of the
    ''' dividend's height and 10% deep; a height of 20 gives ArmHeight 16 and ArmDepth 2.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)

        Dim yTop As Integer = top
        Dim labelItem As XLabel
        Dim lineItem As XLine

        labelItem = Labels("answer")
        labelItem.Top = Me.Top
        yTop += labelItem.Height

        labelItem = Labels("divisor")
        labelItem.Top = yTop

        labelItem = Labels("dividend")
        labelItem.Top = yTop

        lineItem = Lines.Item("divider")
        lineItem.Y1 = Labels("dividend").Top - 1
        lineItem.Y2 = Labels("dividend").Top - 1
        lineItem.ArmHeight = CInt(Labels("dividend").Height * 0.8)
        lineItem.ArmDepth = CInt(Labels("dividend").Height * 0.1)

    End Sub

    ''' <summary>
    ''' Dividend and divisor share the top row, and the answer goes below the divisor with the
    ''' divider 1 unit above it. Only ArmHeight is set here, taken from the divisor's height.
    ''' </summary>
    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)
        Dim lineItem As XLine

        Labels("dividend").Top = top
        Labels("divisor").Top = top
        Labels("answer").Top = top + Labels("divisor").Height

        lineItem = Lines.Item("divider")
        lineItem.Y1 = Labels("answer").Top - 1
        lineItem.Y2 = Labels("answer").Top - 1
        lineItem.ArmHeight = CInt(Labels("divisor").Height * 0.8)
    End Sub

    ''' <summary>
    ''' Every label gets the same top, and the answer line is drawn along the answer's bottom edge.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        Me.Top = top

        Dim labelItem As XLabel
        For Each labelItem In Labels
            labelItem.Top = top
        Next

        Lines.Item("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines.Item("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

#End Region

#Region " Edit "

    ''' <summary>
    ''' Copies the current values into the editor's boxes by position, so the editor needs at least
    ''' as many boxes as the group has numbers. On OK, each box's text becomes that number's
    ''' generated value and the solution is recomputed, which again rewrites the dividend. Any other
    ''' dialog result returns False and leaves the numbers unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using exerciseEditor As New AdvancedDivisionEditor
        exerciseEditor.GroupBox1.Text = ExerciseNumber.Text

        Dim i As Integer

        'Load existing data into number boxes.
        For Each xNumber As Number In Me.NumberGroup.Numbers
            exerciseEditor.TextBoxArray(i).Text = CStr(xNumber.DecimalValue)
            exerciseEditor.TextBoxArray(i).Enabled = True
            i += 1
        Next xNumber

        'Show edit form.
        Dim x As DialogResult = exerciseEditor.ShowDialog

        'If user pressed OK then.
        If x = DialogResult.OK Then
            'Loop through each number, get number of decimal places, and apply modifications.
            i = 0

            Dim decimalValue As Decimal

            For Each xNumber As Number In Me.NumberGroup.Numbers
                'Set decimal places.
                If exerciseEditor.TextBoxArray(i).Text = String.Empty Then
                    xNumber.GeneratedValue = 0
                Else
                    decimalValue = CDec(exerciseEditor.TextBoxArray(i).Text)
                    xNumber.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(decimalValue)

                    'Take care of special cases for currency.
                    If xNumber.Currency Then
                        If xNumber.DecimalPlaces = 1 Then
                            decimalValue *= 10
                        End If
                        If xNumber.DecimalPlaces = 0 Then
                            decimalValue *= 100
                        End If
                        If xNumber.DecimalPlaces > 2 Then
                            decimalValue = Decimal.Round(decimalValue, 2, MidpointRounding.AwayFromZero)
                        End If

                        xNumber.DecimalPlaces = 2
                    End If

                    'Set generated value.
                    xNumber.GeneratedValue = Utilities.RemoveDecimals(decimalValue)
                End If

                'Update number formatting.
                xNumber.ModifiedValue = xNumber.GeneratedValue

                xNumber.SetDecimalFormatting()

                i += 1
            Next xNumber

            'Calculate new solution.
            CalculateSolution()

            'Notify of OK status.
            Return True
        Else
            Return False
        End If
        End Using
    End Function

#End Region

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone gives a shallow copy that shares reference fields with this instance. The
    ''' copy is then passed to the Clone overload that takes an object, and that result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'Copy all value types and references.
        Dim copy As AdvancedDivisionNoRemaindersExercise = DirectCast(MemberwiseClone(), AdvancedDivisionNoRemaindersExercise)

        copy = DirectCast(Clone(copy), AdvancedDivisionNoRemaindersExercise)

        Return copy
    End Function

#End Region

End Class
