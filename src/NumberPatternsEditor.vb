''' <summary>
''' Provides a number-pattern exercise: a dialog that edits a pattern and its solution, the exercise
''' that lays out and draws them, and a value set that holds and serializes the two strings. The
''' exercise's Edit opens the dialog filled from its value set and copies trimmed text back only on
''' OK. Layout expects this call order: CreateStructure adds the keyed labels and line,
''' RefreshStructureFormat sets their text and measures them, and CalculateDimensions sums their
''' widths. SetLocationLeft must then precede SetLocationTop, which infers stacking from the lefts
''' that SetLocationLeft chose. Draw shows the solution label only when the key is requested.
''' </summary>
Public Class NumberPatternsEditor
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim baseFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message box font's name and style but fixes the size at 9 points, so
        ' the dialog does not follow the designer's default font.
        Me.Font = New Font(baseFont.Name, 9, baseFont.Style)

    End Sub

    Private Sub MyEditor_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Focusing and selecting all of the pattern text each time the form activates lets typing
        ' replace the existing pattern at once.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length()
    End Sub

    Private Sub TextBox1_KeyPress(sender As System.Object,
                                  e As System.Windows.Forms.KeyPressEventArgs) _
                                  Handles TextBox1.KeyPress,
                                          TextBox2.KeyPress
    End Sub

    Private Shared Function IsValidEdit() As Boolean
        Return True
    End Function

    Private Sub MyEditor_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) _
       Handles Me.FormClosing
        ' Validation only applies when closing with OK; Cancel or the close box always lets the
        ' form close.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Not IsValidEdit() Then
                ' Cancelling the close keeps the dialog open, so ShowDialog in Edit does not
                ' return yet.
                e.Cancel = True
            End If
        End If
    End Sub

End Class

#Region "Object Model"

#Region "Exercise"

Public Class NumberPatternsExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' The labels and the line are looked up by the keys CreateStructure gives them, so the methods
    ''' that index by "pattern", "solution" or "solutionLine" need CreateStructure to have run
    ''' first.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _lines As New Components.XLineCollection
    Private _valueSet As New NumberPatternsValueSet
    Friend Property ValueSet() As NumberPatternsValueSet
        Get
            Return _valueSet
        End Get
        Set(value As NumberPatternsValueSet)
            _valueSet = value
        End Set
    End Property

    Public Sub New(valueSet As NumberPatternsValueSet)
        Me.ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first lets CreateStructure be called again without adding duplicate keys.
        _labels.Clear()
        _lines.Clear()

        Dim xLabel As New Components.XLabel
        xLabel.Alignment = StringAlignment.Near
        _labels.Add(xLabel, "pattern")

        xLabel = New Components.XLabel
        xLabel.Alignment = StringAlignment.Near
        _labels.Add(xLabel, "solution")

        Dim xLine As New Components.XLine
        _lines.Add(xLine, "solutionLine")

    End Sub

    ''' <summary>
    ''' Each label's text and font are set before its CalculateDimensions call, so the widths that
    ''' layout uses match the current value set. The solution uses keyColor so answers can be told
    ''' apart from the pattern.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        For Each xLabel In _labels
            Select Case xLabel.Key
                Case "pattern"
                    xLabel.Text = ValueSet.Pattern
                    xLabel.Font = font
                    xLabel.CalculateDimensions()
                    xLabel.Color = color
                Case "solution"
                    xLabel.Text = ValueSet.Solution
                    xLabel.Font = font
                    xLabel.Color = keyColor
                    xLabel.CalculateDimensions()
            End Select
        Next

        For Each line In _lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim workingWidth As Integer
        For Each xLabel In _labels
            workingWidth += xLabel.Width
            ' Each label adds 2 pixels of gap. For label widths 120 and 90 the inner width is 214,
            ' and the outer width adds the numbering area.
            workingWidth += 2
        Next
        InnerWidth = workingWidth
        OuterWidth = workingWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the pattern label's height is used, even when SetLocationLeft stacks the labels.
        InnerHeight = _labels("pattern").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function

    Public Function AcquireNumberLabelWidth() As Integer
        Return _labels("pattern").Width
    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        'Layout is Horizontal cuz pattern & solution are on the same line
        Dim labelColumAddress = left + ExerciseNumberingAreaWidth


        ' The sum of the two label widths is compared with the whole column width. For widths 120
        ' and 90 in a 200-pixel column, 210 exceeds 200, so both labels get the same left edge and
        ' are stacked.
        If _labels("pattern").Width + _labels("solution").Width > columnWidth Then
            'if insufficient room then stack the labels vertically
            _labels("pattern").Left = labelColumAddress
            _labels("solution").Left = labelColumAddress
        Else
            'else set the labels side by side
            _labels("pattern").Left = labelColumAddress
            ' Side by side, the solution starts 2 pixels after the pattern, which matches the gap
            ' counted in CalculateInnerWidthHorizontal.
            _labels("solution").Left = _labels("pattern").Left + _labels("pattern").Width + 2
        End If

        _lines("solutionLine").X1 = _labels("solution").Left
        ' The answer line runs from the solution's left edge to the right edge of the column.
        _lines("solutionLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        ' Equal lefts are the signal from SetLocationLeft that the labels are stacked, so this
        ' method gives correct tops only after SetLocationLeft.
        If _labels("pattern").Left = _labels("solution").Left Then
            'if stacking labels vertically then top down with pattern on top
            _labels("pattern").Top = Me.Top
            _labels("solution").Top = Me.Top + _labels("pattern").Height
        Else
            'else set the labels side by side (e.g. uniform tops)
            _labels("pattern").Top = Me.Top
            _labels("solution").Top = Me.Top
        End If

        ' Both ends share one Y at the solution label's bottom, which keeps the answer line
        ' horizontal under the answer.
        _lines("solutionLine").Y1 = _labels("solution").Top + _labels("solution").Height
        _lines("solutionLine").Y2 = _labels("solution").Top + _labels("solution").Height

    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        _labels("solution").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Using myEditor As New NumberPatternsEditor
            myEditor.GroupBox1.Text = ExerciseNumber.Text
            myEditor.TextBox1.Text = ValueSet.Pattern
            myEditor.TextBox2.Text = ValueSet.Solution
            Dim editResponse As DialogResult = myEditor.ShowDialog
            If editResponse = Windows.Forms.DialogResult.OK Then
                ' An empty pattern leaves the value set unchanged and returns False. The check runs
                ' after Trim, so whitespace only text counts as empty.
                If myEditor.TextBox1.Text.Trim() <> String.Empty Then
                    ' Both values are stored trimmed. The solution may be saved empty as long as
                    ' the pattern is not.
                    ValueSet.Pattern = myEditor.TextBox1.Text.Trim()
                    ValueSet.Solution = myEditor.TextBox2.Text.Trim()
                    Return True
                End If
            End If
        End Using
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        Dim xLine As Components.XLine
        For Each xLine In _lines
            xLine.Visible = answerLineOptions.MyAnswerLineVisibility
            xLine.Color = answerLineOptions.MyAnswerLineColor
            xLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            xLine.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    ''' <summary>
    ''' Everything shifts by the same amount, so the stacked or side-by-side arrangement is kept
    ''' without recomputing the layout.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each xLabel In _labels
            xLabel.Left += leftAdjustment
        Next

        For Each line In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each xLabel In _labels
            xLabel.Top += topAdjustment
        Next

        For Each line In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone alone would leave the copy sharing the value set, collections and number
        ' label. Each one is replaced with its own Clone so that changes to the copy do not move
        ' or retext the original.
        Dim copy As NumberPatternsExercise = DirectCast(MemberwiseClone(), NumberPatternsExercise)
        copy.ValueSet = DirectCast(ValueSet.Clone(), NumberPatternsValueSet)
        copy._labels = DirectCast(_labels.Clone(), Components.XLabelCollection)
        copy._lines = DirectCast(_lines.Clone(), Components.XLineCollection)
        copy.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), Components.XLabel)
        Return copy
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each xLabel In _labels
            ' The solution label is drawn only when the key is requested, but a visible answer
            ' line is drawn either way, so it can serve as the blank to write in.
            If xLabel.Key = "solution" Then
                If drawKey Then xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                xLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        For Each line In _lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

    End Sub

    Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
#End Region

#Region "ValueSet"
Public Class NumberPatternsValueSet
    Implements ICloneable, IWriteRead

    Public Property Pattern As String
    Public Property Solution As String

    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml
        If Not writer Is Nothing Then
            ' The pattern attribute is written before the solution attribute, and ReadXml depends
            ' on that order.
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("pattern", Pattern)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteEndElement()
        End If
        ' The writer is returned so calls can be chained; a Nothing writer writes nothing and
        ' comes back as Nothing.
        Return writer
    End Function

    Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        If Not iterator Is Nothing Then
            ' Attributes are read by position, not by name: the first becomes Pattern and the next
            ' becomes Solution. This requires the iterator's current node to be a valueSet element
            ' written by WriteXml.
            iterator.Current.MoveToFirstAttribute()
            Pattern = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Solution = iterator.Current.Value
        End If
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy is enough here because both members are immutable strings.
        Return MemberwiseClone()
    End Function

End Class
#End Region

#End Region
