''' <summary>
''' Lays out, draws, edits and saves an addition exercise in which the first addend and the sum are
''' shown and the second addend is the hidden answer. CreateStructure builds keyed labels and one
''' line for the chosen orientation. RefreshStructureFormat fills and measures them,
''' CalculateDimensions derives the inner and outer size, and SetLocationLeft and SetLocationTop
''' then place everything, so the calls must come in that order. Labels are looked up by key
''' throughout, and the orientation set in CreateStructure picks the vertical or horizontal branch
''' of every later step. Edit changes the shared number group and recalculates the sum, and the key
''' shows the second number.
''' </summary>
Public Class MakeSumExercise : Inherits Items.Exercise

#Region "Declarations"

    ''' <summary>
    ''' Index 0 is the shown first addend and index 1 the hidden answer; Solution receives their sum
    ''' in CalculateSolution.
    ''' </summary>
    Private _numberGroup As MyMath.NumberGroup
    Private _lines As New Components.XLineCollection
    ''' <summary>
    ''' Keyed by the names used in the structure builders; every Item lookup below depends on those
    ''' exact keys.
    ''' </summary>
    Private _labels As New Components.XLabelCollection

#Region "Public Read-Only Properties"

    Public ReadOnly Property NumberGroup As MyMath.NumberGroup
        Get
            Return _numberGroup
        End Get
    End Property

    Public ReadOnly Property Lines As Components.XLineCollection
        Get
            Return _lines
        End Get
    End Property

    Public ReadOnly Property Labels As Components.XLabelCollection
        Get
            Return _labels
        End Get
    End Property

#End Region

#End Region

#Region "Initializers"

    ''' <summary>
    ''' Only the group is stored here; labels and lines exist only after CreateStructure runs.
    ''' </summary>
    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        _numberGroup = numberGroup
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Adds the first two numbers into Solution, e.g. 3.5 + 2 gives 5.5. The currency follows the
    ''' first number, and decimal padding is on only in the vertical layout, where the numbers stack
    ''' in a column. Formatting runs after these settings are assigned.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        With _numberGroup
            Dim number1 As MyMath.Number = .Numbers(0)
            Dim number2 As MyMath.Number = .Numbers(1)
            .Solution.DecimalValue = number1.DecimalValue + number2.DecimalValue

            .Solution.Currency = .Numbers(0).Currency

            .Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(.Solution.DecimalValue)
            If .VerticalOrientation Then .Solution.DecimalPadding = True Else .Solution.DecimalPadding = False
            .Solution.SetFormatting()
        End With
    End Sub

    ''' <summary>
    ''' Clearing first lets the structure be rebuilt for a new orientation without leftover labels
    ''' or duplicate keys.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)
        Me.Orientation = orientation

        Me.Labels.Clear()
        Me.Lines.Clear()

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then CreateNewStructureVertical() Else CreateNewStructureHorizontal()
    End Sub

    ''' <summary>
    ''' Vertical layout: value1 on top, then the operand and answer row, a divider, then the sum in
    ''' value2. The number labels are right-aligned so their digits line up.
    ''' </summary>
    Private Sub CreateNewStructureVertical()
        Dim label As Components.XLabel

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "value1")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "value2")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        Me.Labels.Add(label, "answer")

        label = New Components.XLabel
        Me.Labels.Add(label, "operand")

        Dim line As New Components.XLine
        Me.Lines.Add(line, "divider")
    End Sub

    ''' <summary>
    ''' Reads value1 + answer = value2 on screen, but the labels are added with the answer last,
    ''' which CalculateInnerWidthHorizontal relies on.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()
        Dim label As Components.XLabel

        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "value1")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "operand")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "value2")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "equals")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        Me.Labels.Add(label, "answer")

        Dim line As New Components.XLine
        Me.Lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' Must run after CreateStructure and before CalculateDimensions, since each label is measured
    ''' only after its text and font are set.
    ''' </summary>
    Public Overridable Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        For Each label As Components.XLabel In Labels
            label.Font = font
            label.Color = color

            '<Perform any specialized formatting>
            Select Case label.Key
                Case "value1"
                    label.Text = _numberGroup.Numbers(0).FormattedValue
                Case "value2"
                    ' value2 shows the sum and answer the second addend, so the exercise reads
                    ' first addend + ? = sum.
                    label.Text = _numberGroup.Solution.FormattedValue
                Case "operand"
                    label.Text = My.Resources.SymbolAddition
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "answer"
                    label.Text = _numberGroup.Numbers(1).FormattedValue
                    ' Only the answer takes the key color, overriding the plain color set above.
                    label.Color = keyColor
                Case Else
            End Select
            '</Perform any specialized formatting>

            label.CalculateDimensions()
        Next

        For Each line As Components.XLine In Lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Recolors just the answer label, so a key color change needs no rebuild or re-measure.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        Labels.Item("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Width comes before height; in the vertical layout the width step may widen the answer label.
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
    ''' The column is as wide as the wider value plus the operand, e.g. value1 30, value2 40,
    ''' operand 10 gives 50. A narrower answer label is stretched to 50 so its right-aligned text
    ''' ends on the same edge as the values.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim width As Integer = 0

        If Labels.Item("value1").Width > Labels.Item("value2").Width Then
            width = Labels.Item("value1").Width
        Else
            width = Labels.Item("value2").Width
        End If
        width = width + Labels.Item("operand").Width

        If Labels.Item("answer").Width < width Then Labels.Item("answer").Width = width

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer

        Dim widthSansAnswer As Integer = 0
        ' Each label before the answer (the last label) adds its width plus a 2-pixel gap,
        ' matching the spacing in SetLocationLeftHorizontal.
        For i = 0 To Labels.Count - 2
            Dim labelWidth As Integer = Labels.Item(i).Width
            widthSansAnswer += labelWidth
            widthSansAnswer += 2
        Next
        InnerWidthSansAnswer = widthSansAnswer

        ' Example: value1 20, operand 10, value2 20, equals 10 give 68 without the answer; a
        ' 20-wide answer and its 2-pixel gap make InnerWidth 90. The total matches the placing
        ' order even though the loop visits labels in insertion order.
        InnerWidth = widthSansAnswer + 2 + Labels.Item("answer").Width
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Three rows plus the 2-pixel gap that SetLocationTopVertical leaves below the answer row,
    ''' where the divider sits.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer = 0

        height += Labels.Item("value1").Height
        height += Labels.Item("value2").Height
        height += Labels.Item("answer").Height + 2

        InnerHeight = height
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0

        ' All horizontal labels share one top, so the answer label's height stands for the whole
        ' row.
        height = Labels.Item("answer").Height

        InnerHeight = height
    End Sub


    ''' <summary>
    ''' Depends on InnerWidth from CalculateDimensions; the base class is positioned first.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then SetLocationLeftVertical(left) Else SetLocationLeftHorizontal(left, columnWidth)
    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        Labels.Item("operand").Left = left + ExerciseNumberingAreaWidth
        ' The right edges of the answer and both values meet at the column's right side, while the
        ' operand sits at its left.
        Labels.Item("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels.Item("answer").Width
        Labels.Item("value1").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels.Item("value1").Width
        Labels.Item("value2").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels.Item("value2").Width

        ' The divider spans the full inner width.
        Lines.Item("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines.Item("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub

    ''' <summary>
    ''' Example: left 0, numbering area 30, value1 20 and operand 10 place value1 at 30, the operand
    ''' at 52 and the answer at 64, each followed by a 2-pixel gap.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)
        Dim tempLeft As Integer = left + ExerciseNumberingAreaWidth

        Labels.Item("value1").Left = tempLeft
        tempLeft = tempLeft + Labels.Item("value1").Width + 2

        Labels.Item("operand").Left = tempLeft
        tempLeft = tempLeft + Labels.Item("operand").Width + 2

        Labels.Item("answer").Left = tempLeft
        tempLeft = tempLeft + Labels.Item("answer").Width + 2

        ' width is supposed to be the width of the answer line
        Lines.Item("answerLine").X1 = Labels.Item("answer").Left - 1
        ' The line overhangs the answer by one pixel on each side.
        Lines.Item("answerLine").X2 = Labels.Item("answer").Left + Labels.Item("answer").Width + 1

        Labels.Item("equals").Left = tempLeft
        tempLeft = tempLeft + Labels.Item("equals").Width + 2

        Labels.Item("value2").Left = tempLeft
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then SetLocationTopVertical(top) Else SetLocationTopHorizontal(top)
    End Sub

    Private Sub SetLocationTopVertical(ByVal top As Integer)
        Dim tempTop As Integer = top

        Labels.Item("value1").Top = tempTop
        tempTop = tempTop + Labels.Item("value1").Height

        ' The answer and the operand share the second row.
        Labels.Item("answer").Top = tempTop
        Labels.Item("operand").Top = tempTop
        tempTop = tempTop + Labels.Item("answer").Height + 2

        Labels.Item("value2").Top = tempTop

        ' The divider sits one pixel above the sum, inside the 2-pixel gap.
        Lines.Item("divider").Y1 = Labels.Item("value2").Top - 1
        Lines.Item("divider").Y2 = Labels.Item("value2").Top - 1
    End Sub

    Private Sub SetLocationTopHorizontal(ByVal top As Integer)
        For Each label As Components.XLabel In Labels
            label.Top = top
        Next

        ' The answer line underlines the answer at the bottom of its label.
        Lines.Item("answerLine").Y1 = Labels.Item("answer").Top + Labels.Item("answer").Height
        Lines.Item("answerLine").Y2 = Labels.Item("answer").Top + Labels.Item("answer").Height
    End Sub

    ''' <summary>
    ''' Returns 0 when there are no labels.
    ''' </summary>
    Public Function WidestLabel() As Integer
        Dim width As Integer

        For Each label As Components.XLabel In Labels
            If label.Width > width Then width = label.Width
        Next

        Return width
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        ' Only the horizontal structure creates an "answerLine"; the vertical divider is not
        ' touched here.
        If Lines.Item("answerLine") IsNot Nothing Then
            Lines.Item("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
            Lines.Item("answerLine").Color = answerLineOptions.MyAnswerLineColor
            Lines.Item("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            Lines.Item("answerLine").Width = answerLineOptions.MyAnswerLineWidth
        End If
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As Components.XLabel In Labels
            label.Left += leftAdjustment
            ' Labels with HiddenValue 2 carry their own X range, which must move with them.
            If label.HiddenValue = 2 Then
                label.HiddenValueX1 += leftAdjustment
                label.HiddenValueX2 += leftAdjustment
            End If
        Next

        For Each line As Components.XLine In Lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As Components.XLabel In Labels
            label.Top += topAdjustment
        Next

        For Each line As Components.XLine In Lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' The key's solution is the missing second addend, not the sum held in Solution.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return NumberGroup.Numbers(1).FormattedValue
    End Function

    Public Overrides Function AcquireDecimalSolution() As Decimal
        Return NumberGroup.Numbers(1).DecimalValue
    End Function

    ''' <summary>
    ''' Loads every number into the editor's text boxes in order. On OK, each non-empty box sets
    ''' that number's value and decimal places, an empty box sets it to 0, and the sum is
    ''' recalculated. Returns True only when the dialog ends with OK.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using makeSumEditor As New BasicAdditionEditor

        '<adjust controls>
        makeSumEditor.GroupBox1.Text = ExerciseNumber.Text
        Dim i As Integer
        For Each number As MyMath.Number In _numberGroup.Numbers
            makeSumEditor.TextBoxArray(i).Text = CStr(number.DecimalValue)
            makeSumEditor.TextBoxArray(i).Enabled = True
            i += 1
        Next
        '</adjust controls>

        Dim result As DialogResult = makeSumEditor.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            i = 0
            For Each number As MyMath.Number In _numberGroup.Numbers
                If makeSumEditor.TextBoxArray(i).Text <> String.Empty Then
                    Dim tempDecimal As Decimal = CDec(makeSumEditor.TextBoxArray(i).Text)
                    number.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(tempDecimal)
                    ' The decimal-place count and the stored value are both taken from the same
                    ' entered decimal.
                    number.GeneratedValue = MyMath.Utilities.RemoveDecimals(tempDecimal)
                Else
                    number.GeneratedValue = 0&
                End If
                ' The modified value is reset to the newly entered value.
                number.ModifiedValue = number.GeneratedValue
                number.SetDecimalFormatting()
                i += 1
            Next

            ' Recomputed so Solution matches the edited addends.
            CalculateSolution()

            Return True
        End If

        Return False
        End Using
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' The exercise number is drawn first, then the labels and lines.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each element As Components.XLabel In _labels
            Select Case element.Key
                Case Is = "answer"
                    ' The answer is drawn only with the key, so without it the answer space stays
                    ' empty.
                    If drawKey Then element.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Case Else
                    element.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End Select
        Next

        For Each line As Components.XLine In Lines
            ' Hidden lines, such as a switched-off answer line, are skipped.
            If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

    ''' <summary>
    ''' Writes one number element per number, holding its generated value and decimal places in the
    ''' invariant culture so the text does not vary by locale; the sum is not written. A null writer
    ''' is returned with nothing written.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("exercise")

            For i As Integer = 0 To Me.NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Me.NumberGroup.Numbers(i).GeneratedValue.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers(i).DecimalPlaces.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references only, so each reference field is reassigned from its
        ' own Clone call instead of being shared with the source.
        Dim cloned As MakeSumExercise = DirectCast(MyBase.MemberwiseClone, MakeSumExercise)
        cloned._labels = DirectCast(_labels.Clone, Components.XLabelCollection)
        cloned._lines = DirectCast(_lines.Clone, Components.XLineCollection)
        cloned._numberGroup = DirectCast(_numberGroup.Clone, MyMath.NumberGroup)
        cloned.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, Components.XLabel)

        Return cloned
    End Function

#End Region

End Class
