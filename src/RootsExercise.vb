' Lays out and draws one radical exercise: a small root index, a radical sign, the radicand, an
' equals sign and an answer label with an answer line beneath it. RootsValueSet holds the
' radicand, index, rounding places and solution text, computes the solution and reads and writes
' those values as XML attributes, while RootSymbol draws the radical sign as one four-segment
' path. RefreshStructureFormat looks up the labels that CreateStructure adds, so CreateStructure
' runs first. RefreshStructureFormat then sets the text and fonts and measures each label.
' CalculateDimensions and the SetLocation methods depend on those measured widths, and Draw uses
' the resulting positions.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyMath

''' <summary>
''' Every label, the answer line and the symbol are positioned from the same left and top values, so
''' any move has to shift all of them together.
''' </summary>
Public Class RootsExercise
    Inherits Items.Exercise
    ''' <summary>
    ''' Holds the four labels, found by the keys "root", "number", "equals" and "answer".
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private _rootSymbol As New RootSymbol
    Private _valueSet As New RootsValueSet

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The value set is stored by reference, so later edits through Edit also change the object the
    ''' caller passed in.
    ''' </summary>
    Public Sub New(valueSet As RootsValueSet)
        _valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Both collections are cleared first, so calling this again rebuilds the same keys instead of
    ''' adding duplicates.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        _lines.Clear()

        'root label
        Dim rt As New XLabel
        rt.Alignment = StringAlignment.Near
        _labels.Add(rt, "root")

        'value label
        rt = New XLabel
        rt.Alignment = StringAlignment.Near
        _labels.Add(rt, "number")

        'Equals label
        rt = New XLabel
        rt.Alignment = StringAlignment.Near
        _labels.Add(rt, "equals")

        'answer label
        rt = New XLabel
        rt.Alignment = StringAlignment.Near
        _labels.Add(rt, "answer")

        'answer line
        Dim line As New XLine
        _lines.Add(line, "answerLine")

    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)

        ' The root index uses 60% of the base size; for example, a 12pt font gives a 7.2pt index.
        Dim smallerFont = New Font(font.FontFamily, CSng(font.Size * 0.6), font.Style)

        'refresh label format
        For Each lbl In _labels
            Select Case lbl.Key
                Case "number"
                    ' "n0" formats the radicand with group separators and no decimals in the
                    ' current culture; for example, 12345 shows as "12,345" under en-US.
                    lbl.Text = _valueSet.NumericValue.ToString("n0", Globalization.CultureInfo.CurrentCulture)
                    lbl.Font = font
                    lbl.Color = color
                Case "root"
                    ' A square root shows no index. The single space still gives the label a
                    ' measurable width for the positioning in SetLocationLeft.
                    If _valueSet.Root = 2 Then
                        lbl.Text = " "
                    Else
                        lbl.Text = CStr(_valueSet.Root)
                    End If

                    lbl.Font = smallerFont
                    lbl.Color = color
                Case "equals"
                    lbl.Text = My.Resources.SymbolEquivalent
                    lbl.Font = font
                    lbl.Color = color
                Case "answer"
                    lbl.Text = _valueSet.Solution
                    lbl.Font = font
                    ' The answer uses the key color, which ApplyKeyColorChange can later change on
                    ' its own.
                    lbl.Color = keyColor
            End Select
            ' Each label is measured only after its text and font are set, because the layout
            ' methods read these widths.
            lbl.CalculateDimensions()
        Next

        'refresh symbol
        _rootSymbol.Color = color
        ' The symbol's box is sized from the unreduced font, not from smallerFont.
        _rootSymbol.CalculateDimensions(font)
        ' The radical's bar spans the radicand. This reads the width measured in the loop above,
        ' so the loop has to run first.
        _rootSymbol.TailLength = _labels("number").Width

        'refresh line
        For Each line In _lines
            line.Color = color
        Next

    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Width is the symbol box, the radicand, the equals sign and the answer, plus four 2-unit
    ''' gaps; for example, 10+30+8+20+8 gives 76.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer

        'symbol
        width += _rootSymbol.CheckBoxWidth

        'space
        width += 2

        'number
        width += _labels("number").Width

        'space
        width += 2

        'equals
        width += _labels("equals").Width

        'space
        width += 2

        'answer area
        width += _labels("answer").Width

        'space
        width += 2

        InnerWidth = width
        ' The outer width adds the exercise-numbering column to the inner width.
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' All labels share one top, so the answer label's height stands in for the whole row.
        InnerHeight = _labels("answer").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width
    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The symbol starts 4 units past the numbering area.
        _rootSymbol.Left = left + ExerciseNumberingAreaWidth + 2 + 2
        ' The index is offset from the symbol's centre by a third of its own width, using integer
        ' division. For example, with a symbol at left 50 and width 10 and an index width of 6,
        ' the index starts at 50+5-2=53.
        _labels("root").Left = _rootSymbol.Left + _rootSymbol.CheckBoxWidth \ 2 - _labels("root").Width \ 3
        ' The radicand starts exactly where the symbol's box ends, so the radical's tail runs over
        ' it.
        _labels("number").Left = _rootSymbol.Left + _rootSymbol.CheckBoxWidth
        _labels("equals").Left = _labels("number").Left + _labels("number").Width + 2
        _labels("answer").Left = _labels("equals").Left + _labels("equals").Width + 2

        ' The answer line runs from the start of the answer label to the right edge of the column.
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth

    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        _rootSymbol.Top = top

        ' Labels take the top after the base class has set it, so the row stays aligned with the
        ' exercise.
        For Each lbl In _labels
            lbl.Top = Me.Top
        Next

        ' The line sits on the answer label's bottom edge. It reads the Top just assigned in the
        ' loop above, so that loop has to come first.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height

    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        _labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' The dialog is filled with the current index and radicand. On OK with a non-empty index, both
    ''' values are converted with CInt, the solution is recomputed and True is returned so the
    ''' caller can refresh the layout. Cancel or an empty index leaves the values unchanged and
    ''' returns False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using dialog As New RootsEditor

        dialog.GroupBox1.Text = ExerciseNumber.Text
        dialog.TextBox1.Text = CStr(_valueSet.Root)
        dialog.TextBox2.Text = CStr(_valueSet.NumericValue)

        Dim result As DialogResult = dialog.ShowDialog()

        'respond to new values
        If result = Windows.Forms.DialogResult.OK Then
            If dialog.TextBox1.Text <> String.Empty Then
                _valueSet.Root = CInt(dialog.TextBox1.Text)
                _valueSet.NumericValue = CInt(dialog.TextBox2.Text)

                ' RoundSolutionTo is not changed by the dialog, so the existing rounding setting
                ' still applies.
                _valueSet.CalculateSolution()

                Return True

            End If
        End If

        Return False
        End Using

    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function

    ''' <summary>
    ''' Copies the user's answer-line visibility, color, dash style and thickness onto the one line.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' After the base shift, every label, both ends of each line and the symbol move by the same
    ''' amount, which keeps their relative layout intact.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each lbl In _labels
            lbl.Left += leftAdjustment
        Next

        For Each segment In _lines
            segment.X1 += leftAdjustment
            segment.X2 += leftAdjustment
        Next

        _rootSymbol.Left += leftAdjustment

    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft, applied to the same set of parts.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each lbl In _labels
            lbl.Top += topAdjustment
        Next

        For Each segment In _lines
            segment.Y1 += topAdjustment
            segment.Y2 += topAdjustment
        Next

        _rootSymbol.Top += topAdjustment

    End Sub

    ''' <summary>
    ''' MemberwiseClone would share the reference-type fields, so each one is replaced with its own
    ''' clone. Edits to the copy then don't reach the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim temp As RootsExercise = CType(MemberwiseClone(), RootsExercise)

        temp._valueSet = CType(_valueSet.Clone(), RootsValueSet)

        temp._rootSymbol = CType(_rootSymbol.Clone(), RootSymbol)

        'Reference Type
        temp._labels = CType(_labels.Clone(), XLabelCollection)

        'Reference Type
        temp._lines = CType(_lines.Clone(), XLineCollection)

        'Reference Type
        temp.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

        Return temp

    End Function

    ''' <summary>
    ''' The answer label is drawn only when drawKey is set. Visible lines are drawn either way, so
    ''' the blank answer line still appears on an exercise without the key.
    ''' </summary>
    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _rootSymbol.Draw(graphics, offsetLeft, offsetTop, zoom)
        For Each lbl In _labels
            If lbl.Key <> "answer" Then
                lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                If drawKey = True Then
                    lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            End If
        Next

        For Each segment In _lines
            If segment.Visible = True Then
                segment.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

End Class

''' <summary>
''' Holds the numbers for one exercise and turns them into solution text.
''' </summary>
Public Class RootsValueSet
    Implements ICloneable

    Private _numericValue As Integer
    Private _solution As String
    Private _root As Integer
    Private _roundSolutionTo As Integer

    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(Value As Integer)
            _numericValue = Value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(Value As String)
            _solution = Value
        End Set
    End Property

    Public Property Root() As Integer
        Get
            Return _root
        End Get
        Set(Value As Integer)
            _root = Value
        End Set
    End Property

    Public Property RoundSolutionTo() As Integer
        Get
            Return _roundSolutionTo
        End Get
        Set(Value As Integer)
            _roundSolutionTo = Value
        End Set
    End Property

    ''' <summary>
    ''' Computes NumericValue to the power 1/Root in Double, converts the result to Decimal and
    ''' rounds it when RoundSolutionTo is positive. For example, 2 with Root 2 gives 1.41421356… and
    ''' rounds to 1.41 with RoundSolutionTo 2, while 16 with Root 2 gives exactly 4.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim result As Decimal

        'operate
        result = CType(NumericValue ^ (1 / Root), Decimal)

        'round
        If RoundSolutionTo > 0 Then
            result = MyMath.Utilities.RoundMidPointAwayFromZero(result, RoundSolutionTo)
        End If

        ' CStr uses the current culture, so the decimal separator in the solution text follows the
        ' user's locale.
        Me.Solution = CStr(result)

    End Sub

    ''' <summary>
    ''' Writes one valueSet element whose attributes appear in a fixed order. Numbers use the
    ''' invariant culture, and ReadXml reads the attributes back by position in that same order.
    ''' </summary>
    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing = False Then
            writer.WriteStartElement("valueSet")

            'write data attributes
            writer.WriteAttributeString("numericValue", _numericValue.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", _solution)
            writer.WriteAttributeString("root", _root.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("roundSolutionTo", _roundSolutionTo.ToString(Globalization.CultureInfo.InvariantCulture))

            writer.WriteEndElement()
        End If

        Return writer

    End Function

    ''' <summary>
    ''' Reads the attributes by position, not by name: numericValue, solution, root,
    ''' roundSolutionTo. Input whose attributes come in another order fills the wrong fields. The
    ''' iterator's current navigator is left on the last attribute.
    ''' </summary>
    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then

            'read data attributes
            iterator.Current.MoveToFirstAttribute()
            _numericValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            _solution = iterator.Current.Value

            iterator.Current.MoveToNextAttribute()
            _root = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            _roundSolutionTo = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

        End If

    End Sub

    ''' <summary>
    ''' A shallow copy is enough here because every field is a value type or a string.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MyBase.MemberwiseClone()
    End Function

End Class

''' <summary>
''' Draws the radical sign from a box measured on one digit, with a tail whose length the exercise
''' sets.
''' </summary>
Public Class RootSymbol
    Implements ICloneable

    Private _color As Color = Color.Black
    Private _checkBoxWidth As Integer
    Private _checkBoxHeight As Integer
    Private _top As Integer
    Private _left As Integer
    Private _tailLength As Integer

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(value As Color)
            _color = value
        End Set
    End Property

    Public Property CheckBoxWidth() As Integer
        Get
            Return _checkBoxWidth
        End Get
        Set(value As Integer)
            _checkBoxWidth = value
        End Set
    End Property

    Public Property CheckBoxHeight() As Integer
        Get
            Return _checkBoxHeight
        End Get
        Set(value As Integer)
            _checkBoxHeight = value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(value As Integer)
            _top = value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(value As Integer)
            _left = value
        End Set
    End Property

    Public Property TailLength() As Integer
        Get
            Return _tailLength
        End Get
        Set(value As Integer)
            _tailLength = value
        End Set
    End Property

    ''' <summary>
    ''' The box is the measured size of the digit "2" in the given font.
    ''' </summary>
    Public Sub CalculateDimensions(font As Font)
        Dim test As String = CStr(2)
        Me.CheckBoxWidth = Utilities.GetStringWidth(test, font)
        Me.CheckBoxHeight = Utilities.GetSingleLineStringHeight(test, font)
    End Sub

    ''' <summary>
    ''' Each point is computed in layout units, multiplied by zoom and then shifted by the offset.
    ''' For example, with Left 100, CheckBoxWidth 10, zoom 2 and offsetLeft 50, the first stroke
    ''' starts at x 150 and the second ends at x 160. The strokes go from 60% to 50% of the box
    ''' height, then to the box's bottom edge at its centre, then up to Top at the right edge, then
    ''' along Top.
    ''' </summary>
    Public Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")

        Dim pen As New Pen(Color)

        'first scratch: left anchor to nadir
        Dim firstScratchStartX As Integer = CInt(Left * zoom) - offsetLeft
        Dim firstScratchStartY As Integer = CInt((Top + CheckBoxHeight * 0.6) * zoom) - offsetTop
        Dim firstScratchEndX As Integer = CInt((Left + CheckBoxWidth * 0.1) * zoom) - offsetLeft
        Dim firstScratchEndy As Integer = CInt((Top + CheckBoxHeight * 0.5) * zoom) - offsetTop

        'second scratch: up to apex
        Dim secondScratchStartX As Integer = firstScratchEndX
        Dim secondScratchStartY As Integer = firstScratchEndy
        Dim secondScratchEndX As Integer = CInt((Left + CheckBoxWidth * 0.5) * zoom) - offsetLeft
        Dim secondScratchEndY As Integer = CInt((Top + CheckBoxHeight) * zoom) - offsetTop

        'third scratch: down to above anchore
        Dim thirdScratchStartX As Integer = secondScratchEndX
        Dim thirdScratchStartY As Integer = secondScratchEndY
        Dim thirdScratchEndX As Integer = CInt((Left + CheckBoxWidth) * zoom) - offsetLeft
        Dim thirdScratchEndY As Integer = CInt(Top * zoom) - offsetTop

        'fourth scratch: tail
        Dim fourthScratchStartX As Integer = thirdScratchEndX
        Dim fourthScratchStartY As Integer = thirdScratchEndY
        ' The bar covers 90% of TailLength, so it stops slightly short of the radicand's full
        ' width.
        Dim fourthScratchEndX As Integer = CInt((Left + CheckBoxWidth + TailLength * 0.9) * zoom) - offsetLeft
        Dim fourthScratchEndY As Integer = CInt(Top * zoom) - offsetTop

        Using path As New GraphicsPath
            'first scratch
            path.AddLine(firstScratchStartX, firstScratchStartY, firstScratchEndX, firstScratchEndy)
            'second scratch
            path.AddLine(secondScratchStartX, secondScratchStartY, secondScratchEndX, secondScratchEndY)
            'third scratch
            path.AddLine(thirdScratchStartX, thirdScratchStartY, thirdScratchEndX, thirdScratchEndY)
            'fourth scratch
            path.AddLine(fourthScratchStartX, fourthScratchStartY, fourthScratchEndX, fourthScratchEndY)
            ' The strokes are added as one path, so they draw as a single connected shape.
            graphics.DrawPath(pen, path)
        End Using

        pen.Dispose()

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy holds every setting, since all the fields are value types.
        Return DirectCast(MemberwiseClone(), RootSymbol)
    End Function

End Class
