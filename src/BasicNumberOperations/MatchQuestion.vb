' Lays out and draws one row of a matching exercise: an index letter, the two operands with an
' operator symbol, an equals sign, and a right-aligned answer letter above an answer line, plus a
' small filled circle past the right edge where a connecting line can attach. MatchQuestion keeps
' its labels in a collection keyed by role and reads its numbers from an OperationValues, which
' also computes the solution and reads and writes itself as XML. Callers run CreateStructure, then
' RefreshStructureFormat to fill in and measure the labels, then CalculateDimensions, and only
' then SetLocationLeft and SetLocationTop, because each step reads sizes set by the step before.
' The Adjust methods shift a question that is already placed, and Draw renders it at a given zoom
' and offset.
Imports System.Xml

Namespace BasicNumberOperations
Public Class MatchQuestion
    ''' <summary>
    ''' Labels are looked up by key string, so the keys used in CreateStructure,
    ''' RefreshStructureFormat, SetLocationLeft and Draw must stay identical.
    ''' </summary>
    Private m_labels As New Components.XLabelCollection()
    Private m_answerLine As New Components.XLine()
    Private m_operationValues As New OperationValues()
    ''' <summary>
    ''' The bounds last given to SetLocationLeft; the right bound anchors the answer label, the end
    ''' of the answer line and the connection circle.
    ''' </summary>
    Private m_left As Integer
    Private m_right As Integer
    ''' <summary>
    ''' Fill color of the connection circle; it is set only by RefreshStructureFormat.
    ''' </summary>
    Private m_color As Color = Color.Black
    Private _width As Integer
    Private _height As Integer
    Private _top As Integer

    ''' <summary>
    ''' Center of the circle drawn by DrawCircle: X is set in SetLocationLeft, Y in SetLocationTop,
    ''' and both move with the Adjust methods.
    ''' </summary>
    Private _connectionPoint As Point

    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(value As Integer)
            _height = value
        End Set
    End Property

    Public Property Top As Integer
        Get
            Return _top
        End Get
        Set(value As Integer)
            _top = value
        End Set
    End Property

    Public Property ConnectionPoint As Point
        Get
            Return _connectionPoint
        End Get
        Set(value As Point)
            _connectionPoint = value
        End Set
    End Property


    Private _matchingOptions As MatchingEnumeration
    Public Property MatchingOptions As MatchingEnumeration
        Get
            Return _matchingOptions
        End Get
        Set(value As MatchingEnumeration)
            _matchingOptions = value
        End Set
    End Property

    Public Sub New(ByVal operationValues As OperationValues)
        m_operationValues = operationValues
    End Sub

    ''' <summary>
    ''' Clears first so that repeated calls do not add duplicate keys; the six labels get only their
    ''' alignment here, and their text and size come from RefreshStructureFormat.
    ''' </summary>
    Public Sub CreateStructure()

        m_labels.Clear()

        Dim myLabel As New Components.XLabel()
        myLabel.Alignment = StringAlignment.Near
        m_labels.Add(myLabel, "index")

        myLabel = New Components.XLabel()
        myLabel.Alignment = StringAlignment.Far
        m_labels.Add(myLabel, "value1")

        myLabel = New Components.XLabel()
        myLabel.Alignment = StringAlignment.Near
        m_labels.Add(myLabel, "value2")

        myLabel = New Components.XLabel()
        myLabel.Alignment = StringAlignment.Center
        m_labels.Add(myLabel, "operand")

        myLabel = New Components.XLabel()
        myLabel.Alignment = StringAlignment.Near
        m_labels.Add(myLabel, "equals")

        myLabel = New Components.XLabel()
        myLabel.Alignment = StringAlignment.Near
        m_labels.Add(myLabel, "answer")
    End Sub

    ''' <summary>
    ''' Fills each label's text from the operation values, applies the font and color and measures
    ''' the label, which CalculateDimensions and SetLocationLeft then depend on.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        m_color = color

        For Each element As Components.XLabel In m_labels

            Select Case element.Key

                Case "index"
                    element.Text = MyMath.Utilities.GetLetterForNumber(m_operationValues.Index).ToLower(Globalization.CultureInfo.CurrentCulture) & "."
                Case "value1"
                    element.Text = MyMath.Utilities.NumberToCurrentCultureFormat(m_operationValues.Value1)
                Case "value2"
                    element.Text = MyMath.Utilities.NumberToCurrentCultureFormat(m_operationValues.Value2)
                Case "operand"
                    element.Text = GetOperand()
                Case "equals"
                    element.Text = My.Resources.SymbolEquivalent
                Case "answer"
                    element.Text = m_operationValues.MatchLetter

            End Select

            element.Font = font
            element.Color = color
            element.CalculateDimensions()
        Next
        ' Runs after the loop so the answer letter alone is set apart in keyColor instead of the
        ' general color.
        m_labels("answer").Color = keyColor
        m_answerLine.Color = color
    End Sub

    ''' <summary>
    ''' Maps the operation to its display symbol; any value outside the four cases gives an empty
    ''' operand label.
    ''' </summary>
    Private Function GetOperand() As String
        Select Case m_operationValues.Operation
            Case OperationEnumeration.Addition : Return My.Resources.SymbolAddition
            Case OperationEnumeration.Subtraction : Return My.Resources.SymbolSubtraction
            Case OperationEnumeration.Multiplication : Return My.Resources.SymbolMultiplication
            Case OperationEnumeration.Division : Return MyMath.Utilities.GetHorizontalDivisionFormat()
            Case Else : Return String.Empty
        End Select
    End Function

    Public Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Adds each label width plus a 2-pixel gap, then 50 for the answer area; six labels 10 wide
    ''' give 6 * 12 + 50 = 122.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim innerWidth As Integer
        For Each label As Components.XLabel In m_labels
            innerWidth += label.Width
            innerWidth += 2
        Next
        _width = innerWidth + 50
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        'The text height of all values should be the same.  Get the height of
        'value1 to save time.
        '
        _height = m_labels.Item("value1").Height
    End Sub

    ''' <summary>
    ''' Places labels in display order (index, value1, operand, value2, equals), which differs from
    ''' their order in the collection; with leftAlign 0 and widths 10, 20, 8, 20, 10 they start at
    ''' 0, 12, 34, 44 and 66, and the answer line runs from 78 to rightAlign.
    ''' </summary>
    Public Sub SetLocationLeft(ByVal leftAlign As Integer, ByVal rightAlign As Integer)
        m_left = leftAlign
        m_right = rightAlign

        Dim left As Integer = leftAlign
        m_labels.Item("index").Left = left
        left += m_labels.Item("index").Width + 2
        m_labels.Item("value1").Left = left
        left += m_labels.Item("value1").Width + 2
        m_labels.Item("operand").Left = left
        left += m_labels.Item("operand").Width + 2
        m_labels.Item("value2").Left = left
        left += m_labels.Item("value2").Width + 2
        m_labels.Item("equals").Left = left
        left += m_labels.Item("equals").Width + 2
        ' The answer label is right-aligned on rightAlign instead of following the running left
        ' position.
        m_labels.Item("answer").Left = rightAlign - m_labels.Item("answer").Width

        m_answerLine.X1 = left
        m_answerLine.X2 = rightAlign
        ' The offset of 3 equals the circle radius in DrawCircle, so the circle's left edge sits
        ' on rightAlign.
        _connectionPoint.X = m_right + 3


    End Sub

    ''' <summary>
    ''' Puts every label on one shared top and the answer line along the bottom of the answer label;
    ''' the connection Y uses _height, so CalculateDimensions must have run first, e.g. top 100 and
    ''' height 15 give 100 + 7 = 107.
    ''' </summary>
    Public Sub SetLocationTop(ByVal top As Integer)

        Me.Top = top
        For Each label As Components.XLabel In m_labels
            label.Top = top
        Next
        m_answerLine.Y1 = m_labels.Item("answer").Top + m_labels.Item("answer").Height
        m_answerLine.Y2 = m_answerLine.Y1
        _connectionPoint.Y = _top + _height \ 2
    End Sub

    ''' <summary>
    ''' Sets KeyColor on every label, which is a separate property from the Color assigned in
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Sub RefreshKeyColor(ByVal keyColor As Color)
        For Each label As Components.XLabel In m_labels
            label.KeyColor = keyColor
        Next
    End Sub

    Public Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Recolors every label, the answer included, and the answer line, but leaves m_color, so the
    ''' circle keeps the color from RefreshStructureFormat.
    ''' </summary>
    Public Sub ApplyFontColorChange(ByVal newColor As Color)
        For Each label As Components.XLabel In m_labels
            label.Color = newColor
        Next
        m_answerLine.Color = newColor
    End Sub

    ''' <summary>
    ''' Shifts everything already placed without measuring again, and keeps m_left and m_right in
    ''' step with the labels.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        m_left += leftAdjustment
        m_right += leftAdjustment
        For Each label As Components.XLabel In m_labels
            label.Left += leftAdjustment
        Next
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
        _connectionPoint.X += leftAdjustment

    End Sub

    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        _top += topAdjustment
        For Each label As Components.XLabel In m_labels
            label.Top += topAdjustment
        Next
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
        _connectionPoint.Y += topAdjustment
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the value fields and the connection point, and then the values,
    ''' labels and line are replaced with their own clones so that changing the copy leaves the
    ''' original's objects untouched.
    ''' </summary>
    Public Function Clone() As Object
        Dim myClone As MatchQuestion = CType(MemberwiseClone(), MatchQuestion)
        myClone.m_operationValues = CType(m_operationValues.Clone(), OperationValues)
        myClone.m_labels = CType(m_labels.Clone(), Components.XLabelCollection)
        myClone.m_answerLine = CType(m_answerLine.Clone(), Components.XLine)
        Return myClone
    End Function

    ''' <summary>
    ''' The answer letter is drawn only when drawKey is set and the matching mode is not Lines; the
    ''' line depends on its Visible flag, and the circle is always drawn.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, toPrinter As Boolean)

        For Each element As Components.XLabel In m_labels

            If element.Key = "answer" Then
                If drawKey And MatchingOptions <> MatchingEnumeration.Lines Then
                    element.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If


            Else
                element.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

        Next
        If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
        DrawCircle(graphics, zoom, offsetLeft, offsetTop)
    End Sub

    ''' <summary>
    ''' Scales the circle's corner by zoom before subtracting the unscaled offset; X 103, zoom 2 and
    ''' offsetLeft 10 give a left of 200 - 10 = 190 and a size of 12.
    ''' </summary>
    Public Sub DrawCircle(graphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer)
        If (graphics Is Nothing) Then
            Throw New ArgumentNullException("graphics")
        End If

        Dim rect As Rectangle
        Using brush = New SolidBrush(m_color)
            rect = New Rectangle(CInt(((_connectionPoint.X - 3) * zoom)) - offsetLeft, CInt(((_connectionPoint.Y - 3) * zoom)) - offsetTop, CInt((6 * zoom)), CInt((6 * zoom)))
            graphics.FillEllipse(brush, rect)
        End Using

    End Sub
End Class

''' <summary>
''' Holds the numbers of one problem; Index feeds the index label and MatchLetter the answer label
''' of MatchQuestion.
''' </summary>
Public Class OperationValues : Implements ICloneable
    Public Property Index As Integer
    Public Property Operation As OperationEnumeration
    Public Property Value1 As Integer
    Public Property Value2 As Integer
    Public Property Solution As Integer

    'The following properties are needed for printing: matching
    Public Property MatchLetter As String
    Public Property MatchIndex As Integer


    ''' <summary>
    ''' Only the four listed operations set Solution, and any other value leaves it unchanged;
    ''' Integer arithmetic here raises OverflowException on overflow unless overflow checks are
    ''' turned off.
    ''' </summary>
    Public Sub CalculateSolution()
        Select Case Operation
            Case OperationEnumeration.Addition
                Solution = Value1 + Value2
            Case OperationEnumeration.Subtraction
                Solution = Value1 - Value2
            Case OperationEnumeration.Multiplication
                Solution = Value1 * Value2
            Case OperationEnumeration.Division
                ' A zero on either side gives 0 instead of dividing; otherwise the \ operator
                ' truncates toward zero, so 7 and 2 give 3.
                If Value1 = 0 Or Value2 = 0 Then
                    Solution = 0
                Else
                    Solution = Value1 \ Value2
                End If
        End Select

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies every property, which is enough for these integer, enum and
        ' string properties.
        Return CType(MemberwiseClone(), OperationValues)
    End Function

    ''' <summary>
    ''' Nothing is written for a null writer, and the same writer is returned in either case;
    ''' numbers use the invariant culture so that files read back the same under any locale.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            writer.WriteStartElement("operationValues")
            writer.WriteAttributeString("index", Index.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("matchIndex", MatchIndex.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("matchLetter", MatchLetter)

            ' CStr on the enum writes its numeric value, which ReadXml converts back with CType.
            writer.WriteAttributeString("operation", CStr(Operation))
            writer.WriteAttributeString("solution", Solution.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value1", Value1.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value2", Value2.ToString(Globalization.CultureInfo.InvariantCulture))

            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes by position, not by name, so they must appear in the order WriteXml writes
    ''' them; Current must already sit on the operationValues element, and the iterator itself is
    ''' not advanced.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Index = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            MatchIndex = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            MatchLetter = (iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Operation = CType(iterator.Current.Value, OperationEnumeration)
            iterator.Current.MoveToNextAttribute()
            ' The stored solution is read back as it is rather than recomputed from the values.
            Solution = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value1 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Value2 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

End Class
End Namespace
