' Lays out and draws a single arithmetic fact exercise (two integers, an operation and the
' solution) as a set of keyed labels and lines, and holds the value sets behind quick facts and
' fraction/decimal exercises. CreateStructure builds the labels and lines for the chosen
' orientation and operation. RefreshStructureFormat then fills their text and measures them.
' CalculateDimensions turns those measurements into the inner and outer sizes, and SetLocationLeft
' and SetLocationTop position every element from those sizes. Later moves go through
' AdjustLocationLeft and AdjustLocationTop, and Draw renders the result, showing the answer only
' on the key. The value sets carry the numbers, compute solutions and read and write themselves as
' a positional XML attribute list.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items

Public Class QuickFactsExercise
    Inherits Exercise

    ''' <summary>
    ''' Labels and lines are looked up by string key throughout, so every key read by the sizing and
    ''' placement code must have been added by the structure method that matches the current
    ''' orientation and operation.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private _valueSet As New QuickFactsValueSet


    ''' <summary>
    ''' Stores the caller's value set by reference, so later changes the caller makes to it, or Edit
    ''' makes through it, are seen by both.
    ''' </summary>
    Public Sub New(ByVal valueSet As QuickFactsValueSet)
        MyBase.New()

        _valueSet = valueSet

    End Sub

    ''' <summary>
    ''' Clearing both collections first lets this be called again after an orientation change
    ''' without leaving keys from the previous layout.
    ''' </summary>
    Public Overrides Sub CreateStructure(ByVal orientation As Enumerations.OrientationEnumeration)

        Me.Orientation = orientation
        _labels.Clear()
        _lines.Clear()

        If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' The vertical layout stacks the values right-aligned above the answer. Division gets no
    ''' operand label and only a divider line, styled "division", and has no answer line. Every
    ''' other operation gets an operand label and both a divider and an answer line.
    ''' </summary>
    Private Sub CreateNewStructureVertical()

        ' value1
        Dim label As New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "value1")

        ' value2
        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "value2")

        ' operand
        If Not _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
            label = New XLabel
            label.Alignment = StringAlignment.Near
            _labels.Add(label, "operand")
        End If

        ' answer
        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "answer")

        Dim line As XLine
        If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
            ' divider line
            line = New XLine
            line.Style = "division"
            _lines.Add(line, "dividerLine")
        Else
            ' divider line
            line = New XLine
            _lines.Add(line, "dividerLine")

            ' answer line
            line = New XLine
            _lines.Add(line, "answerLine")
        End If


    End Sub

    ''' <summary>
    ''' The horizontal layout puts value1, operand, value2, equals and answer on one row, all
    ''' near-aligned, with an answer line under the answer and no divider.
    ''' </summary>
    Private Sub CreateNewStructureHorizontal()

        ' value1
        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "value1")

        ' value2
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "value2")

        ' operand
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "operand")

        ' equals
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "equals")

        ' answer
        label = New XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "answer")

        ' answer line
        Dim line As New XLine
        _lines.Add(line, "answerLine")

    End Sub

    ''' <summary>
    ''' Must run after CreateStructure and before CalculateDimensions, because label widths and
    ''' heights come from the CalculateDimensions call each label makes here.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        For Each label As XLabel In _labels
            Select Case label.Key
                Case "value1"
                    label.Text = _valueSet.FirstValue
                Case "value2"
                    label.Text = _valueSet.SecondValue
                Case "operand"
                    ' while in vertical orientation, in division, don't write the operand sign
                    If (_valueSet.Operation = QuickFactsOperationEnumeration.Division And Orientation = Enumerations.OrientationEnumeration.Vertical) Then
                        ' don't write anything
                    Else
                        ' For vertical division no "operand" label exists, so the empty branch
                        ' above only matters for an operand label left from another layout.
                        label.Text = MyMath.Utilities.GetOperand(_valueSet.Operation)
                    End If
                Case "equals"
                    ' The equals label exists only in the horizontal structure, and it gets its
                    ' symbol only while the orientation is horizontal.
                    If Orientation = Enumerations.OrientationEnumeration.Horizontal Then label.Text = My.Resources.SymbolEquivalent
                Case "answer"
                    label.Text = _valueSet.Solution
            End Select

            ' settings outside select case so that all label elements get the same settings
            label.Font = font
            ' Every label gets the normal color here; the answer label's color is replaced with
            ' the key color straight after the loop.
            label.Color = color
            label.CalculateDimensions()
        Next

        ' recolor the answer since it's part of the answer key
        _labels("answer").Color = keyColor

        For Each line As XLine In _lines
            line.Color = color
        Next

    End Sub

    ''' <summary>
    ''' Picks the width and height pair for the current layout; each pair reads only keys created by
    ''' the matching structure method.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
                CalculateInnerWidthVerticalDivision()
                CalculateInnerHeightVerticalDivision()
            Else
                CalculateInnerWidthVertical()
                CalculateInnerHeightVertical()
            End If

        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If

    End Sub

    ''' <summary>
    ''' Width is the wider value plus the operand column to its left. For example, value widths 30
    ''' and 20 with an operand of 10 give an inner width of 40, and the numbering area width is
    ''' added for the outer width.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()

        Dim maxWidth As Integer
        If _labels("value1").Width > _labels("value2").Width Then
            maxWidth = _labels("value1").Width
        Else
            maxWidth = _labels("value2").Width
        End If

        maxWidth += _labels("operand").Width

        InnerWidth = maxWidth
        OuterWidth = maxWidth + ExerciseNumberingAreaWidth

    End Sub


    ''' <summary>
    ''' Width is the wider of value2 and the answer, plus value1 and a 4 px gap; the same 4 px gap
    ''' separates value2 from value1 when they are placed.
    ''' </summary>
    Private Sub CalculateInnerWidthVerticalDivision()

        Dim maxWidth As Integer = 0
        If _labels("value2").Width >= _labels("answer").Width Then
            maxWidth = _labels("value2").Width
        Else
            maxWidth = _labels("answer").Width
        End If

        maxWidth += _labels("value1").Width + 4

        InnerWidth = maxWidth
        OuterWidth = maxWidth + ExerciseNumberingAreaWidth

    End Sub

    ''' <summary>
    ''' The answer line's Width is its stroke thickness, so SetAnswerLineOptions changes this
    ''' height. The extra 2 px matches the gap above the answer in SetLocationTopVertical.
    ''' </summary>
    Private Sub CalculateInnerHeightVertical()

        Dim height As Integer

        height += _labels("value1").Height   ' first value
        height += _labels("value2").Height   ' second value
        height += _labels("answer").Height + 2   ' answer
        height += _lines("answerLine").Width ' answer line

        InnerHeight = height

    End Sub

    ''' <summary>
    ''' Only the answer row, the value row and the 2 px gap between them count, because in vertical
    ''' division both values share one row.
    ''' </summary>
    Private Sub CalculateInnerHeightVerticalDivision()

        Dim height As Integer = _labels("answer").Height + _labels("value2").Height + 2

        InnerHeight = height

    End Sub

    ''' <summary>
    ''' Each of the five horizontal labels adds its width plus a 2 px margin. For example, widths
    ''' 10, 10, 10, 10 and 20 give 60 + 10 = 70.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim width As Integer

        For Each label As XLabel In _labels
            width += label.Width
            width += 2
        Next

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub


    ''' <summary>
    ''' All horizontal labels share one row, so value1's height stands for the row.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()

        InnerHeight = _labels("value1").Height

    End Sub


    Public Overrides Function AcquireAnswerLabelWidth() As Integer

        Return _labels("answer").Width

    End Function

    ''' <summary>
    ''' The base call runs first, and the vertical division layout is then chosen by the
    ''' VerticalDivisionFormat setting: 0 selects the standard layout, and any other value selects
    ''' the non-standard one.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
                If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                    SetLocationLeftVerticalDivision(left)
                Else
                    SetLocationLeftVerticalDivisionNonStandard(left)
                End If
            Else
                SetLocationLeftVertical(left)
            End If
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If

    End Sub

    ''' <summary>
    ''' The right edge is left + numbering area + InnerWidth. With left 100, numbering 20 and inner
    ''' 40 the edge is 160, so a value 30 wide starts at 130 while the operand and both lines start
    ''' at 120.
    ''' </summary>
    Private Sub SetLocationLeftVertical(ByVal left As Integer)

        Dim width As Integer = left + ExerciseNumberingAreaWidth + InnerWidth    ' exercise width
        Dim labelWidth As Integer = left + ExerciseNumberingAreaWidth   ' label measure starts after the exercise numbering area

        ' all elements should line up to the right edge of the exercise
        _labels("value1").Left = width - _labels("value1").Width
        _labels("value2").Left = width - _labels("value2").Width
        _labels("answer").Left = width - _labels("answer").Width

        ' except the operand, which needs to line up with the left label edge
        _labels("operand").Left = labelWidth

        _lines("dividerLine").X1 = labelWidth
        _lines("dividerLine").X2 = width

        _lines("answerLine").X1 = labelWidth
        _lines("answerLine").X2 = width

    End Sub

    ''' <summary>
    ''' Requires InnerWidth from CalculateDimensions, since the right edge is derived from it.
    ''' </summary>
    Private Sub SetLocationLeftVerticalDivision(ByVal left As Integer)

        ' line up the wider of the two values with the answer
        ' line up the other value with the symbol
        If _labels("value1").Width >= _labels("answer").Width Then
            ' When value1 is at least as wide as the answer, value1 is pushed to the right edge
            ' and the answer is right-aligned under it. Otherwise the answer takes the right edge
            ' and value1 starts at the answer's left.
            With _labels("value1")
                .Left = left + ExerciseNumberingAreaWidth + InnerWidth - .Width
            End With
            With _labels("answer")
                .Left = _labels("value1").Left + _labels("value1").Width - _labels("answer").Width
            End With
        Else
            With _labels("answer")
                .Left = left + ExerciseNumberingAreaWidth + InnerWidth - .Width
            End With
            With _labels("value1")
                .Left = _labels("answer").Left
            End With
        End If

        With _labels("value2")
            .Left = _labels("value1").Left - .Width - 4
        End With


        ' also line up the divider line with the wider of the two values
        _lines("dividerLine").X1 = _labels("value1").Left - 2
        ' The divider starts 2 px left of value1, inside the 4 px gap before value2, and ends at
        ' value1's right edge.
        _lines("dividerLine").X2 = _labels("value1").Left + _labels("value1").Width

    End Sub


    ''' <summary>
    ''' In this layout value2 sits 2 px right of value1 and the answer is left-aligned with value2,
    ''' so InnerWidth is not used here.
    ''' </summary>
    Private Sub SetLocationLeftVerticalDivisionNonStandard(ByVal left As Integer)

        ' line up all values along the left side, indented by the exercise numbering area
        _labels("value1").Left = left + ExerciseNumberingAreaWidth

        _labels("value2").Left = _labels("value1").Left + _labels("value1").Width + 2
        _labels("answer").Left = _labels("value2").Left

        ' also line up the divider line with the wider of the two values
        Dim dividerLineWidth As Integer
        ' The divider spans whichever of the answer and value2 is wider, starting at their shared
        ' left edge.
        If _labels("answer").Width > _labels("value2").Width Then
            dividerLineWidth = _labels("answer").Width
        Else
            dividerLineWidth = _labels("value2").Width
        End If
        _lines("dividerLine").X1 = _labels("value2").Left
        _lines("dividerLine").X2 = _labels("value2").Left + dividerLineWidth

    End Sub

    ''' <summary>
    ''' Places the labels left to right in visual order value1, operand, value2, equals, answer,
    ''' adding each width plus a 2 px margin to a running x.
    ''' </summary>
    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnWidth As Integer)

        Dim newWidth As Integer = left + ExerciseNumberingAreaWidth
        _labels("value1").Left = newWidth   ' value1
        newWidth += _labels("value1").Width + 2   ' add value width and column margin
        _labels("operand").Left = newWidth   ' operand
        newWidth += _labels("operand").Width + 2  ' add value width and column margin
        _labels("value2").Left = newWidth   ' value2
        newWidth += _labels("value2").Width + 2   ' add value width and column margin
        _labels("equals").Left = newWidth ' equals
        newWidth += _labels("equals").Width + 2   ' add value width and column margin
        _labels("answer").Left = newWidth   ' answer

        ' answer line
        _lines("answerLine").X1 = _labels("answer").Left
        ' The answer line runs from the answer's left edge to the end of the column, so its length
        ' depends on columnWidth rather than the answer width.
        _lines("answerLine").X2 = left + columnWidth

    End Sub

    ''' <summary>
    ''' Uses the same branch choice as SetLocationLeft, so the vertical division format setting must
    ''' not change between the two calls.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        If Orientation = Enumerations.OrientationEnumeration.Vertical Then
            If _valueSet.Operation = QuickFactsOperationEnumeration.Division Then
                If My.Forms.FormWorkspace.AppSettings.VerticalDivisionFormat = 0 Then
                    SetLocationTopVerticalDivision(top)
                Else
                    SetLocationTopVerticalDivisionNonStandard(top)
                End If
            Else
                SetLocationTopVertical(top)
            End If
        Else
            SetLocationTopHorizontal(top)
        End If

    End Sub

    ''' <summary>
    ''' newTop advances by each value label's height. valuesTop keeps the top of the most recently
    ''' visited value label, which the operand reuses, and the answer sits 2 px below the running
    ''' top. With top 100 and values 20 high: 100, 120, answer at 142, divider at 141 and answer
    ''' line at 162.
    ''' </summary>
    Private Sub SetLocationTopVertical(ByVal top As Integer)

        ' take two tops: one is is for the value1 and value2 labels, the other top is for the symbol
        Dim valuesTop As Integer
        Dim newTop As Integer = top

        For Each label As XLabel In _labels
            Select Case label.Key
                Case "value1", "value2" ' top
                    label.Top = newTop
                    valuesTop = newTop
                    newTop += label.Height
                Case "operand"  ' symbol top
                    label.Top = valuesTop
                Case "answer"
                    label.Top = newTop + 2
            End Select
        Next

        ' The divider sits 1 px above the answer, inside the 2 px gap; the answer line sits at the
        ' answer's bottom edge.
        _lines("dividerLine").Y1 = _labels("answer").Top - 1
        _lines("dividerLine").Y2 = _labels("answer").Top - 1

        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height


    End Sub

    ''' <summary>
    ''' The answer row goes on top, at Me.Top as left by the base call, and both values share
    ''' the row 2 px below it. ArmHeight and ArmDepth scale with value1's height: a
    ''' height of 20 gives 16 and 2.
    ''' </summary>
    Private Sub SetLocationTopVerticalDivision(ByVal top As Integer)

        Dim newTop As Integer = top

        With _labels("answer")
            .Top = Me.Top
            newTop += .Height + 2
        End With

        ' value2 top
        With _labels("value2")
            .Top = newTop
        End With


        ' value1 top
        With _labels("value1")
            .Top = newTop
        End With

        ' divider lines
        _lines("dividerLine").Y1 = _labels("value1").Top - 1
        ' With top 100 and an answer 20 high, both values sit at 122 and the divider at 121, just
        ' above the value row.
        _lines("dividerLine").Y2 = _labels("value1").Top - 1
        _lines("dividerLine").ArmHeight = _labels("value1").Height * 0.8
        _lines("dividerLine").ArmDepth = _labels("value1").Height * 0.1


    End Sub

    ''' <summary>
    ''' Both values share the top row and the answer sits 2 px below value2, with the divider 1 px
    ''' above the answer.
    ''' </summary>
    Private Sub SetLocationTopVerticalDivisionNonStandard(ByVal top As Integer)

        With _labels("value1")
            .Top = top
        End With

        With _labels("value2")
            .Top = top
        End With

        With _labels("answer")
            .Top = top + _labels("value2").Height + 2
        End With


        ' divider lines
        _lines("dividerLine").Y1 = _labels("answer").Top - 1
        _lines("dividerLine").Y2 = _labels("answer").Top - 1
        ' Only ArmHeight is set here; ArmDepth keeps whatever value the line already had.
        _lines("dividerLine").ArmHeight = _labels("value2").Height * 0.8

    End Sub


    ''' <summary>
    ''' Every label gets the same top, and the answer line is drawn at the answer's bottom edge.
    ''' </summary>
    Private Sub SetLocationTopHorizontal(ByVal top As Integer)

        For Each label As XLabel In _labels

            label.Top = top

        Next

        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height

    End Sub


    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        ' Only the answer label changes color, matching the recolor done at the end of
        ' RefreshStructureFormat.
        For Each label As XLabel In _labels
            If label.Key = "answer" Then
                label.Color = keyColor
            End If
        Next

    End Sub

    Public Overrides Function Edit() As Boolean

        Using editor As New QuickFactsEditor
        ' The editor shows the exercise number and both values; the operation cannot be changed
        ' here.
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = _valueSet.FirstValue
        editor.TextBox2.Text = _valueSet.SecondValue

        Dim result As DialogResult = editor.ShowDialog

        If result = DialogResult.OK Then
            If Not editor.TextBox1.Text = String.Empty Then
                ' Both boxes are trimmed and converted with CInt, and the solution is recomputed
                ' so the answer label text is current on the next refresh. True is returned only
                ' on OK with a non-empty first box.
                _valueSet.FirstValue = CInt(editor.TextBox1.Text.Trim)
                _valueSet.SecondValue = CInt(editor.TextBox2.Text.Trim)
                _valueSet.CalculateSolution()
                Return True
            End If
        End If

        ' Cancel, or an empty first box, leaves the value set untouched and returns False.
        Return False
        End Using

    End Function

    ''' <summary>
    ''' Acquires the formatted solution of this quick facts exercise.
    ''' </summary>
    ''' <returns>Formatted solution of this quick facts exercise.</returns>
    Public Overrides Function AcquireFormattedSolution() As String

        ' Returns the integer solution as text, so division shows only the truncated quotient.
        Return CStr(_valueSet.Solution)

    End Function


    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)


        ' if it is division and vertical, do nothing, default behavior with the answer line invisible

        If _valueSet.Operation = QuickFactsOperationEnumeration.Division And Orientation = Enumerations.OrientationEnumeration.Vertical Then
            ' do nothing

            ' if it is a non-division problem of in a horizontal layout, use this behavior
        Else

            ' Vertical division has no "answerLine" key, so the branch above keeps this lookup
            ' away from that layout. The Width set here is the stroke thickness that
            ' CalculateInnerHeightVertical adds to the height.
            _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
            _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
            _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth

        End If

    End Sub

    Public Overloads Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        ' After the base shift, each label and both line ends move by the same amount so the
        ' elements keep their positions relative to the exercise.
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next

        For Each line As XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next

    End Sub

    Public Overloads Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next

        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next

    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every field by reference, so the value set, both collections and the
    ''' exercise number label are replaced with clones. Without that, edits to the copy would move
    ''' or change the original.
    ''' </summary>
    Public Overrides Function Clone() As Object

        'copy all items by value here
        'copy all items that are reference types using the object's Clone method

        Dim exercise As QuickFactsExercise = CType(Me.MemberwiseClone(), QuickFactsExercise)
        exercise._valueSet = CType(_valueSet.Clone, QuickFactsValueSet)
        exercise._labels = CType(_labels.Clone(), XLabelCollection)
        exercise._lines = CType(_lines.Clone(), XLineCollection)
        exercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

        Return exercise


    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ' we still need to draw the exercise number on the answer key, so always draw it here
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' cycle through the collection of labels, drawing each individually
        For Each label As XLabel In _labels

            ' only draw answers if the answer key flag is set here
            If label.Key = "answer" Then
                ' The answer label is drawn only when drawing the key; every other label, and the
                ' exercise number above, is drawn either way.
                If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

        Next

        For Each line As XLine In _lines

            ' Lines hidden through SetAnswerLineOptions are skipped.
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If

        Next

    End Sub

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        Return Nothing

    End Function


End Class

''' <summary>
''' The two operands, the operation and the cached solution. The solution is stored rather than
''' derived, so it changes only when CalculateSolution runs or Solution is set.
''' </summary>
Public Class QuickFactsValueSet
    Implements ICloneable

    Private _operation As QuickFactsOperationEnumeration
    Private _firstValue As Integer
    Private _secondValue As Integer
    Private _solution As Integer

    Public Property Operation() As QuickFactsOperationEnumeration
        Get
            Return _operation
        End Get
        Set(ByVal value As QuickFactsOperationEnumeration)
            _operation = value
        End Set
    End Property

    Public Property FirstValue() As Integer
        Get
            Return _firstValue
        End Get
        Set(ByVal value As Integer)
            _firstValue = value
        End Set
    End Property

    Public Property SecondValue() As Integer
        Get
            Return _secondValue
        End Get
        Set(ByVal value As Integer)
            _secondValue = value
        End Set
    End Property

    Public Property Solution() As Integer
        Get
            Return _solution
        End Get
        Set(ByVal value As Integer)
            _solution = value
        End Set
    End Property

    ''' <summary>
    ''' Division uses integer division, which truncates: 7 and 2 give 3, and -7 and 2 give -3. A
    ''' zero in either operand gives 0 instead of raising a divide-by-zero error. An operation
    ''' outside the four cases leaves Solution as it was.
    ''' </summary>
    Public Sub CalculateSolution()

        Select Case Operation
            Case QuickFactsOperationEnumeration.Addition
                Solution = FirstValue + SecondValue
            Case QuickFactsOperationEnumeration.Subtraction
                Solution = FirstValue - SecondValue
            Case QuickFactsOperationEnumeration.Multiplication
                Solution = FirstValue * SecondValue
            Case QuickFactsOperationEnumeration.Division
                If FirstValue = 0 Or SecondValue = 0 Then
                    Solution = 0
                Else
                    Solution = FirstValue \ SecondValue
                End If
        End Select

    End Sub


    ''' <summary>
    ''' Writes one valueSet element whose attributes, in order, are firstValue, secondValue and
    ''' operation. ReadXml reads them by position, so this order must not change. The solution is
    ''' not written and must be recomputed after reading. A null writer writes nothing and is
    ''' returned as is.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        If Not writer Is Nothing Then

            writer.WriteStartElement("valueSet")

            writer.WriteAttributeString("firstValue", FirstValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("secondValue", SecondValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
            ' The operation is written with CStr and read back with CType from the string, so the
            ' two conversions have to stay symmetric.
            writer.WriteAttributeString("operation", CStr(Operation))

            writer.WriteEndElement()

        End If

        Return writer

    End Function

    ''' <summary>
    ''' Expects the iterator's current node to be the valueSet element, and moves that node's cursor
    ''' through its attributes by position rather than by name.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)

        If Not iterator Is Nothing Then
            ' nodes
            iterator.Current.MoveToFirstAttribute()

            ' Parsing goes through the invariant-culture helper to match the invariant formatting
            ' used by WriteXml.
            FirstValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()

            SecondValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()

            Operation = CType(iterator.Current.Value, QuickFactsOperationEnumeration)

        End If

    End Sub


    ''' <summary>
    ''' A shallow copy is a full copy here because every field is an Integer or an enumeration
    ''' value.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        'copy all items by value here
        'copy all items that are reference types using the object's Clone method

        Return Me.MemberwiseClone()

    End Function

End Class

''' <summary>
''' Holds a fraction, its decimal equivalent, and a flag for which form is the answer. DecimalValue
''' is derived from Fraction by CalculateSolution.
''' </summary>
Public Class FractionsDecimalsValueSet
    Implements ICloneable

    Private _decimalValue As Decimal
    Private _fraction As Fractions.Fraction
    Private _fractionToDecimal As Boolean

    Public Property DecimalValue() As Decimal
        Get
            Return _decimalValue
        End Get
        Set(ByVal value As Decimal)
            _decimalValue = value
        End Set
    End Property

    Public Property Fraction() As Fractions.Fraction
        Get
            Return _fraction
        End Get
        Set(ByVal value As Fractions.Fraction)
            _fraction = value
        End Set
    End Property

    Public Property FractionToDecimal() As Boolean
        Get
            Return _fractionToDecimal
        End Get
        Set(ByVal value As Boolean)
            _fractionToDecimal = value
        End Set
    End Property


    ''' <summary>
    ''' Requires Fraction to be set; the decimal is recomputed from it and replaces whatever
    ''' DecimalValue held.
    ''' </summary>
    Public Sub CalculateSolution()

        ' solution is always the decimal value
        DecimalValue = Fraction.ToDecimal()

    End Sub


    Public Function AcquireFormattedSolution() As String

        Dim solution As Decimal

        If FractionToDecimal Then
            ' Decimal.Round rounds to three places with midpoints going to the even digit: 1/3
            ' becomes 0.333 and 0.0625 becomes 0.062.
            solution = Decimal.Round(DecimalValue, 3)
            Return MyMath.Utilities.NumberToCurrentCultureFormat(solution)
        Else
            Return Fraction.ToString
        End If

    End Function


    ''' <summary>
    ''' The attributes fractionToDecimal and decimalValue come first, in that order, and the
    ''' fraction is written inside this element before it is closed. ReadXml relies on both that
    ''' order and that nesting.
    ''' </summary>
    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        If Not writer Is Nothing Then

            writer.WriteStartElement("valueSet")

            ' set attributes
            writer.WriteAttributeString("fractionToDecimal", FractionToDecimal)
            ' The Boolean is converted implicitly to text ("True" or "False") for the attribute,
            ' and ReadXml converts that text back implicitly.
            writer.WriteAttributeString("decimalValue", DecimalValue.ToString(System.Globalization.CultureInfo.InvariantCulture))

            ' procede to the fraction valueset
            writer = Fraction.WriteXml(writer)

            writer.WriteEndElement()

        End If

        Return writer

    End Function

    ''' <summary>
    ''' Reads the two attributes by position, then returns to the element and takes its first child
    ''' element as the fraction.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)

        If Not iterator Is Nothing Then

            iterator.Current.MoveToFirstAttribute()

            FractionToDecimal = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()

            DecimalValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)

            ' The cursor must go back from the attributes to the element before its child elements
            ' can be selected.
            iterator.Current.MoveToParent()


            Dim childIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

            ' children nodes - fraction
            childIterator.MoveNext()

            childIterator.Current.MoveToFirstAttribute()

            ' The fraction's attributes are taken by position as characteristic, numerator and
            ' denominator, while the constructor takes them in a different order: numerator,
            ' denominator, characteristic.
            Dim characteristic As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(childIterator.Current.Value)

            childIterator.Current.MoveToNextAttribute()

            Dim numerator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(childIterator.Current.Value)

            childIterator.Current.MoveToNextAttribute()

            Dim denominator As Integer = MyMath.Utilities.IntegerStringToInvariantInteger(childIterator.Current.Value)

            Fraction = New Fractions.Fraction(numerator, denominator, characteristic)

        End If


    End Sub


    ''' <summary>
    ''' Fraction is replaced with its own clone so the copy does not share the fraction object with
    ''' the original; the decimal and the flag are values and are copied directly.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        'copy all items by value here
        'copy all items that are reference types using the object's Clone method

        Dim valueSet As FractionsDecimalsValueSet = CType(Me.MemberwiseClone(), FractionsDecimalsValueSet)
        valueSet.Fraction = CType(Fraction.Clone, Fractions.Fraction)

        Return valueSet

    End Function

End Class
