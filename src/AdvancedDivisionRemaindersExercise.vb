' Builds and lays out a division exercise whose answer is a whole-number quotient followed by an
' "R" remainder, for example "3 R2". CalculateSolution turns the two numbers of the NumberGroup
' into that answer text. CreateStructure builds the labels and lines for one orientation.
' RefreshStructureFormat fills their text and measures them. CalculateDimensions and the
' SetLocation methods then size and place them from those measurements, so the calls must run in
' that order. Edit reads new values from a dialog and recomputes the solution, and Clone copies
' the exercise.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components
Imports System.Globalization


Public Class AdvancedDivisionRemaindersExercise
    Inherits AdvancedOperationsExercise

    Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' Numbers(0) is the dividend and Numbers(1) the divisor, matching the labels filled in
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim N1 As Number = NumberGroup.Numbers(0)
        Dim N2 As Number = NumberGroup.Numbers(1)
        Dim remainder As Decimal

        ' A zero divisor gives a quotient of 0 instead of a division error, so the remainder below
        ' equals the whole dividend.
        If N2.DecimalValue = 0 Then
            NumberGroup.Solution.DecimalValue = 0
        Else
            ' Truncate rounds toward zero. For 17 / 5, 3.4 becomes 3 and the remainder is 17 - 15
            ' = 2. For -17 / 5, -3.4 becomes -3 and the remainder is -2.
            NumberGroup.Solution.DecimalValue = Decimal.Truncate((N1.DecimalValue / N2.DecimalValue))
        End If

        remainder = N1.DecimalValue - (NumberGroup.Solution.DecimalValue * N2.DecimalValue)
        ' The remainder suffix is appended only after SetFormatting, so it follows the quotient
        ' text already in FormattedValue.
        NumberGroup.Solution.SetFormatting()

        ' Only the dividend's Currency flag decides how the remainder is printed, and the
        ' divisor's flag is not consulted.
        If Not NumberGroup.Numbers(0).Currency Then
            NumberGroup.Solution.FormattedValue &= " R" & remainder.ToString(CultureInfo.CurrentCulture)
        Else
            ' The currency remainder is scaled down by a hundred and shown with two decimals in
            ' the current culture's currency format, so a remainder of 125 is printed as 1.25.
            remainder = remainder * 0.01
            NumberGroup.Solution.FormattedValue &= " R" & remainder.ToString("C2", CultureInfo.CurrentCulture)
        End If
    End Sub

    '****************************************************************************
    '###################### Create the Exercise Structure #######################
    '****************************************************************************
    Public Overrides Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        ' Both collections are cleared first, so calling this again, for example after an
        ' orientation change, rebuilds the layout instead of adding duplicate keys.
        Me.Orientation = orientation
        Labels.Clear()
        Lines.Clear()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The vertical layout uses the divisor, dividend and answer labels plus a "division" styled
    ''' line. It has no operand or equals label, which is why RefreshStructureFormat only touches
    ''' those in horizontal mode.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim label As XLabel

        '---------------------------------------------------------------------
        'Create Divisor label                                        
        '---------------------------------------------------------------------
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "divisor", "number")


        '---------------------------------------------------------------------
        'Create Dividend Label
        '---------------------------------------------------------------------
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "dividend", "number")

        '---------------------------------------------------------------------
        'Create 1st Answer Row Labels
        '---------------------------------------------------------------------
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "answer")

        'LINES-------------------------------------------------------
        Dim line As XLine

        '------------------------------
        'Create Division symbol line
        '------------------------------
        line = New XLine
        line.Style = "division"
        Lines.Add(line, "divider")
    End Sub

    ''' <summary>
    ''' Labels are added in reading order (dividend, operand, divisor, equals, answer), which
    ''' CalculateInnerWidthHorizontal depends on because it walks the collection by index.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim label As XLabel

        '---------------------------------------------------------------------
        'Create Dividend Label                                        
        '---------------------------------------------------------------------
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "dividend", "number")

        '---------------------------------------------------------------------
        'Create Operand label       
        '---------------------------------------------------------------------
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "operand")


        '---------------------------------------------------------------------
        'Create Divisor label                                        
        '---------------------------------------------------------------------
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "divisor", "number")

        '---------------------------------------------------------------------
        'Create Equal Sign Label
        '---------------------------------------------------------------------
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "equals")

        '---------------------------------------------------------------------
        'Create 1st Answer Row Labels
        '---------------------------------------------------------------------
        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "answer")

        'LINES
        Dim line As XLine

        '------------------------------
        'Create line below answer
        '------------------------------
        line = New XLine
        Lines.Add(line, "answerLine")
    End Sub

    '****************************************************************************
    '####################### Refresh the Exercise Format ########################
    '****************************************************************************
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' Each label's text and font must be set before its CalculateDimensions call, because the
        ' exercise layout methods later read the resulting Width and Height.
        Dim label As XLabel
        Dim marker As Integer

        '----------------------------------------------------
        'Set Divisor format 
        '----------------------------------------------------
        label = Labels("divisor")
        label.Text = NumberGroup.Numbers(1).FormattedValue
        marker += 1
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        '----------------------------------------------------
        'Set Dividend format 
        '----------------------------------------------------
        label = Labels("dividend")
        label.Text = NumberGroup.Numbers(0).FormattedValue
        marker += 1
        label.Font = font
        label.Color = color
        label.CalculateDimensions()

        ' The operand and equals labels exist only in the horizontal structure, so looking them up
        ' in vertical mode would find no such key.
        If Orientation = OrientationEnumeration.Horizontal Then
            '----------------------------------------------------
            'Set Operand format 
            '----------------------------------------------------
            label = Labels("operand")
            label.Text = Utilities.GetHorizontalDivisionFormat()
            label.Font = font
            label.Color = color
            label.CalculateDimensions()

            '----------------------------------------------------
            'Set Equal Sign format 
            '----------------------------------------------------
            label = Labels("equals")
            label.Text = My.Resources.SymbolEquivalent
            label.Font = font
            label.Color = color
            label.CalculateDimensions()
        End If

        '----------------------------------------------------
        'Set Answer Top format 
        '----------------------------------------------------
        label = Labels("answer")
        label.Text = NumberGroup.Solution.FormattedValue
        label.Font = font
        ' The answer alone is drawn in the key color, and ApplyKeyColorChange can later recolour
        ' it without a full refresh.
        label.Color = keyColor
        label.CalculateDimensions()

        For Each line As XLine In Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Labels("answer").Color = keyColor
    End Sub


    '****************************************************************************
    '################## Calculate Dimensions of the Exercise ####################
    '****************************************************************************
    Public Overrides Sub CalculateDimensions()
        ' The widths and heights depend on label sizes measured in RefreshStructureFormat, and
        ' InnerWidth feeds SetLocationLeftVertical, so this runs between those two steps.
        If Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' The width is the wider of dividend and answer, plus the divisor width and a 4 px gap. For a
    ''' dividend of 40, an answer of 55 and a divisor of 20, the result is 55 + 20 + 4 = 79.
    ''' OuterWidth then adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim result As Integer = 0
        If Labels("dividend").Width >= Labels("answer").Width Then
            result = Labels("dividend").Width
        Else
            result = Labels("answer").Width
        End If
        result += Labels("divisor").Width + 4
        InnerWidth = result
        OuterWidth = result + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer
        Dim result As Integer = 0
        ' Each label adds its width plus a 2 px spacer, so the five horizontal labels carry 10 px
        ' of spacing. This matches the 2 px gaps used in SetLocationLeftHorizontal.
        For i = 0 To Labels.Count - 1
            result += Labels(i).Width
            result += 2 'spacer
        Next
        InnerWidth = result
        OuterWidth = result + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim result As Integer = 0
        ' There are two rows, the answer above and the dividend below, with 2 px between them.
        result = (Labels("answer").Height + Labels("dividend").Height) + 2
        InnerHeight = result
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim result As Integer = 0
        ' All horizontal labels share one row, so the answer height alone sets the height.
        result = Labels("answer").Height
        InnerHeight = result
    End Sub


    '****************************************************************************
    '#################### Set Locations of Exercise Elements ####################
    '****************************************************************************
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        ' The base positioning runs first. A VerticalDivisionFormat of 0 selects the standard
        ' bracket layout, and any other value selects the alternative layout.
        MyBase.SetLocationLeft(left, columnWidth)
        If Orientation = OrientationEnumeration.Vertical Then
            If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                SetLocationLeftVertical(left)
            Else 'use non-standard
                SetLocationLeftVerticalNonStandard(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    ''' <summary>
    ''' Whichever of dividend and answer is wider is right-aligned at the inner area's right edge,
    ''' and the other label is given the same Left. Both therefore start at one x position, with the
    ''' divisor placed to their left.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Dim label As XLabel
        If Labels("dividend").Width >= Labels("answer").Width Then
            '--------------------------
            'Dividend is widest label
            '--------------------------
            label = Labels("dividend")
            label.Left = left + ExerciseNumberingAreaWidth + InnerWidth - label.Width

            'Answer
            label = Labels("answer")
            label.Left = Labels("dividend").Left
        Else
            '--------------------------
            'Answer is widest label
            '--------------------------
            label = Labels("answer")
            label.Left = left + ExerciseNumberingAreaWidth + InnerWidth - label.Width

            'Dividend
            label = Labels("dividend")
            label.Left = Labels("answer").Left
        End If

        'Divisor
        label = Labels("divisor")
        ' The 4 px gap here matches the +4 added in CalculateInnerWidthVertical.
        label.Left = Labels("dividend").Left - label.Width - 4

        'Divider
        Lines("divider").X1 = Labels("dividend").Left - 2
        ' The divider starts 2 px left of the dividend and ends at the dividend's right edge.
        Lines("divider").X2 = Labels("dividend").Left + Labels("dividend").Width
    End Sub

    ''' <summary>
    ''' The dividend sits at the left edge with the divisor 2 px to its right, and the answer goes
    ''' below the divisor. The line spans whichever of answer and divisor is wider.
    ''' </summary>
    Private Sub SetLocationLeftVerticalNonStandard(ByVal left As Integer)
        Dim wide As Integer

        'Dividend
        Labels("dividend").Left = left + ExerciseNumberingAreaWidth

        'Divisor
        Labels("divisor").Left = Labels("dividend").Left + Labels("dividend").Width + 2

        'Answer
        Labels("answer").Left = Labels("divisor").Left

        'Line
        If Labels("answer").Width > Labels("divisor").Width Then
            wide = Labels("answer").Width
        Else
            wide = Labels("divisor").Width
        End If
        Lines("divider").X1 = Labels("divisor").Left
        Lines("divider").X2 = Labels("divisor").Left + wide
    End Sub

    ''' <summary>
    ''' The labels are placed left to right, each 2 px after the previous one. The answer line runs
    ''' from the answer's left edge to the column's right edge at left + columnWidth.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim label As XLabel
        Dim labelLeft As Integer

        labelLeft = left + ExerciseNumberingAreaWidth
        'factor 1
        label = Labels("dividend")
        label.Left = labelLeft
        labelLeft += label.Width + 2

        'operand
        label = Labels("operand")
        label.Left = labelLeft
        labelLeft += label.Width + 2

        'factor 2
        label = Labels("divisor")
        label.Left = labelLeft
        labelLeft += label.Width + 2

        'equals
        label = Labels("equals")
        label.Left = labelLeft
        labelLeft += label.Width + 2

        'answer
        label = Labels("answer")
        label.Left = labelLeft
        labelLeft += label.Width + 2

        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' The base runs first, then the same VerticalDivisionFormat choice as in SetLocationLeft picks
    ''' the layout, so both axes always use one format.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Orientation = OrientationEnumeration.Vertical Then
            If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                SetLocationTopVertical(top)
            Else
                SetLocationTopVerticalNonStandard(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If
    End Sub

    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim label As XLabel
        Dim rowTop As Integer = top

        'answer
        label = Labels("answer")
        ' The answer takes Me.Top, while the next row is offset from the top parameter by the
        ' answer's height.
        label.Top = Me.Top
        rowTop += label.Height

        label = Labels("divisor")
        label.Top = rowTop
        label = Labels("dividend")
        label.Top = rowTop

        'line
        Lines("divider").Y1 = Labels("dividend").Top - 1
        Lines("divider").Y2 = Labels("dividend").Top - 1
        Lines("divider").ArmHeight = CInt(Labels("dividend").Height * 0.8)
        Lines("divider").ArmDepth = CInt(Labels("dividend").Height * 0.1)
    End Sub

    Private Sub SetLocationTopVerticalNonStandard(ByVal top As Integer)
        'Dividend
        Labels("dividend").Top = top

        'Divisor
        Labels("divisor").Top = top

        'Answer
        Labels("answer").Top = top + Labels("divisor").Height

        'Line
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1
        Lines("divider").ArmHeight = CInt(Labels("divisor").Height * 0.8)
    End Sub

    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        Dim label As XLabel

        ' Every label, including the operand and equals labels, shares the one top value.
        Me.Top = top
        For Each label In Labels
            label.Top = top
        Next

        'answer line
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    '****************************************************************************
    '######################### Edit the Exercise Values ########################
    '****************************************************************************
    Public Overrides Function Edit() As Boolean
        ' The Using block disposes the dialog on every return path. The text boxes are filled in
        ' the same order as NumberGroup.Numbers, so TextBoxArray(i) corresponds to the i-th
        ' number.
        Using dialogBox As New AdvancedDivisionEditor
        dialogBox.GroupBox1.Text = ExerciseNumber.Text
        Dim i As Integer

        For Each number As Number In NumberGroup.Numbers
            dialogBox.TextBoxArray(i).Text = CType(number.DecimalValue, String)
            dialogBox.TextBoxArray(i).Enabled = True
            i += 1
        Next

        Dim result As Windows.Forms.DialogResult = dialogBox.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then
            Dim tempValue As Decimal
            i = 0
            For Each number As Number In NumberGroup.Numbers
                ' An empty box sets the number to 0.
                If dialogBox.TextBoxArray(i).Text <> String.Empty Then
                    tempValue = CDec(dialogBox.TextBoxArray(i).Text)
                    number.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(tempValue)
                    ' Currency input is brought to exactly two decimal digits before
                    ' RemoveDecimals is applied. For example, 3 becomes 300, 3.5 becomes 35, and
                    ' 3.456 rounds away from zero to 3.46.
                    If number.Currency Then
                        If number.DecimalPlaces = 1 Then
                            tempValue = tempValue * 10
                        End If
                        If number.DecimalPlaces = 0 Then
                            tempValue = tempValue * 100
                        End If
                        If number.DecimalPlaces > 2 Then
                            tempValue = Decimal.Round(tempValue, 2, MidpointRounding.AwayFromZero)
                        End If
                        number.DecimalPlaces = 2
                    End If
                    number.GeneratedValue = Utilities.RemoveDecimals(tempValue)
                Else
                    number.GeneratedValue = 0
                End If
                ' ModifiedValue is reset to the new GeneratedValue. CalculateSolution then
                ' recomputes the quotient and remainder from the edited numbers.
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()
                i += 1
            Next
            CalculateSolution()

            Return True
        Else 'dialog cancelled
            ' A cancelled dialog leaves every number unchanged and returns False.
            Return False
        End If
        End Using
    End Function

    '****************************************************************************
    '########################### Clone the Exercise #############################
    '****************************************************************************
    Public Overrides Function Clone() As Object
        ' A shallow member copy is made first and then passed to the base Clone, and the object
        ' that call returns is the result.
        Dim exercise As AdvancedDivisionRemaindersExercise = CType(Me.MemberwiseClone, AdvancedDivisionRemaindersExercise)
        exercise = CType(MyBase.Clone(exercise), AdvancedDivisionRemaindersExercise)
        Return exercise
    End Function

End Class
