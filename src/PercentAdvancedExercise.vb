' Defines a percent-of-a-number worksheet exercise that renders a row reading "percent of number
' equals solution". One of the three values can be drawn hidden as the answer.
' PercentAdvancedValueSet holds the numbers, computes the solution and formats each value for
' display and XML. PercentAdvancedExercise turns those strings into five keyed labels and lays
' them out in one row. Callers must run CreateStructure, then RefreshStructureFormat, then
' CalculateDimensions and the location setters, in that order. PercentAdvancedEditor is the modal
' dialog that Edit uses to change the percent and the number.
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Globalization

Public Class PercentAdvancedEditor

    Public Sub New()
        InitializeComponent()
        ' Uses the system message-box font family and style at a fixed 9-point size, so the dialog
        ' follows the desktop theme without growing with its size setting.
        Dim fontMessageBox As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(fontMessageBox.Name, 9, fontMessageBox.Style)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Each time the dialog activates, the percent box gets focus with its whole text selected,
        ' so typing replaces the old value.
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Lets through only digits, the decimal separator as Utilities decides it, and control keys
    ''' such as Backspace. Anything else, such as a minus sign or a letter, is swallowed. Pasted
    ''' text is not filtered here, which is why IsValidEdit parses both boxes again.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress
        Select Case True
            Case Char.IsNumber(e.KeyChar)
                e.Handled = False
            Case Utilities.IsDecimalSeparator(e.KeyChar)
                e.Handled = False
            Case Char.IsControl(e.KeyChar)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    Private Function IsValidEdit() As Boolean
        Dim value As Decimal
        ' Parses with the current culture, so an empty box or one holding two separators fails
        ' here. The parsed value is thrown away because only success matters.
        If Decimal.TryParse(TextBox1.Text, value) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = 20
            TextBox1.Focus()
            Return False
        End If

        If Decimal.TryParse(TextBox2.Text, value) = False Then
            MsgBox("Not a valid number.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox2.SelectionStart = 0
            TextBox2.SelectionLength = 20
            TextBox2.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Validation runs only when the dialog is closing with OK. Cancelling the close keeps the
    ''' dialog open, so Edit never sees OK with text that fails Decimal.TryParse.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If IsValidEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub

End Class

''' <summary>
''' Lays out one exercise as a row of labels after the exercise number and marks the hidden label
''' when drawing.
''' </summary>
Public Class PercentAdvancedExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Keyed label collection. Its insertion order is the left-to-right order used by the width sum
    ''' and by SetLocationLeft.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _valueSet As New PercentAdvancedValueSet
    ''' <summary>
    ''' Line colour saved by RefreshStructureFormat and passed to DrawHiddenValue when the hidden
    ''' label is drawn.
    ''' </summary>
    Private m_lineColor As Color

    Public Sub New(ByVal valueSet As PercentAdvancedValueSet)
        ' Keeps the caller's value set object itself, so Edit's changes are visible to whoever
        ' else holds it.
        _valueSet = valueSet
    End Sub

    Public Function AcquireHiddenValue() As Integer
        Return _valueSet.HiddenValue
    End Function

    Public Overrides Sub CreateStructure()
        ' Clearing first lets CreateStructure be called again without adding duplicate keys.
        _labels.Clear()
        Dim l As New Components.XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "percent")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "operand")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "number")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "equals")

        l = New Components.XLabel
        l.Alignment = StringAlignment.Far
        _labels.Add(l, "solution")
    End Sub

    ''' <summary>
    ''' Must follow CreateStructure: labels are matched by key, and each one measures itself after
    ''' its text and font are set. CalculateDimensions then reads these widths.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        m_lineColor = color
        For Each l As Components.XLabel In _labels
            Select Case l.Key
                Case "percent"
                    l.Text = _valueSet.AcquireFormattedPercent
                Case "operand"
                    ' A non-blank multiplication format from the app settings replaces the default
                    ' "of" symbol, while a setting of only spaces falls back to the resource.
                    If FormWorkspace.AppSettings.MultiplicationOfFormat.Trim <> String.Empty Then
                        l.Text = FormWorkspace.AppSettings.MultiplicationOfFormat
                    Else
                        l.Text = My.Resources.SymbolOf
                    End If
                Case "number"
                    l.Text = _valueSet.AcquireFormattedNumericValue
                Case "equals"
                    l.Text = My.Resources.SymbolEquivalent
                Case "solution"
                    l.Text = _valueSet.AcquireFormattedSolution
                Case Else
                    'No action necessary.
            End Select
            l.Font = font
            l.Color = color
            l.KeyColor = keyColor
            l.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Label widths must already be set by RefreshStructureFormat or the Set…LabelWidth methods,
    ''' because these routines only add them up.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        'Labels are calculated using the structure; these routines set the dimensions of the structure, not the labels.
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim l As Integer = 0

        ' Each label adds its width plus a 2-pixel gap, matching the step in SetLocationLeft. For
        ' example, widths 30, 10, 40, 10 and 50 give 140 + 5×2 = 150 for InnerWidth, and
        ' OuterWidth adds the numbering area.
        For i = 0 To _labels.Count - 1
            l = l + _labels(i).Width
            l = l + 2
        Next

        InnerWidth = l
        OuterWidth = l + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Row height is taken from the solution label alone, not the tallest label.
        InnerHeight = _labels("solution").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("solution").Width
    End Function

    Public Function AcquirePercentLabelWidth() As Integer
        Return _labels("percent").Width
    End Function

    Public Function AcquireNumberLabelWidth() As Integer
        Return _labels("number").Width
    End Function

    ''' <summary>
    ''' Overrides a label's measured width. InnerWidth is not recomputed here, so
    ''' CalculateDimensions must run again for the new width to count.
    ''' </summary>
    Public Sub SetAnswerLabelWidth(ByVal width As Integer)
        _labels("solution").Width = width
    End Sub

    Public Sub SetPercentLabelWidth(ByVal width As Integer)
        _labels("percent").Width = width
    End Sub

    Public Sub SetNumberLabelWidth(ByVal width As Integer)
        _labels("number").Width = width
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim l As Components.XLabel
        ' Labels start to the right of the exercise number area and advance by width plus 2, the
        ' same spacing CalculateInnerWidthHorizontal assumes.
        Dim x As Integer = left + ExerciseNumberingAreaWidth
        For Each l In _labels
            l.Left = x
            x = x + l.Width + 2
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Dim l As Components.XLabel
        For Each l In _labels
            ' Every label is placed at Me.Top as read after the base call, not at the top
            ' argument.
            l.Top = Me.Top
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        For Each l As Components.XLabel In _labels
            ' Only the row's labels are updated here; the exercise number label is not touched.
            l.KeyColor = keyColor
        Next
    End Sub

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        For Each l As Components.XLabel In _labels
            Select Case l.Key
                ' The operand and equals labels never hold a hidden value, so they get no answer
                ' line.
                Case "solution", "percent", "number"
                    l.AnswerLineOptions = answerLineOptions
            End Select
        Next
    End Sub

    Public Overloads Overrides Function Edit() As Boolean
        Using editor As New PercentAdvancedEditor

        editor.GroupBox1.Text = ExerciseNumber.Text
        ' Decimals are converted to text implicitly in the current culture, matching how the
        ' editor parses them back.
        editor.TextBox1.Text = _valueSet.Percent
        editor.TextBox2.Text = _valueSet.Number
        Dim dr As DialogResult

        dr = editor.ShowDialog()
        If dr = Windows.Forms.DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                ' CDec cannot fail here, because the editor's FormClosing has already rejected
                ' text that Decimal.TryParse refuses. The label texts are not refreshed, so
                ' callers need RefreshStructureFormat after a True result.
                _valueSet.Percent = CDec(editor.TextBox1.Text)
                _valueSet.Number = CDec(editor.TextBox2.Text)
                _valueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using

        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        ' Returns the text of whichever value is hidden: 0 is the percent, 1 the number and 2 the
        ' solution. Any other value yields an empty string.
        Select Case _valueSet.HiddenValue
            Case 0 'Percent
                Return _valueSet.AcquireFormattedPercent
            Case 1 'Number
                Return _valueSet.AcquireFormattedNumericValue
            Case 2 'Solution
                Return _valueSet.AcquireFormattedSolution
        End Select
        Return String.Empty
    End Function

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each l As Components.XLabel In _labels
            l.Left = l.Left + leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each l As Components.XLabel In _labels
            l.Top = l.Top + topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone would share the value set, labels and number label with the original, so
        ' each is cloned again. Without this, moving or editing the copy would change the
        ' original.
        Dim newExercise As PercentAdvancedExercise = CType(Me.MemberwiseClone, PercentAdvancedExercise)
        newExercise._valueSet = CType(_valueSet.Clone, PercentAdvancedValueSet)
        newExercise._labels = CType(_labels.Clone, Components.XLabelCollection)
        newExercise.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)
        Return newExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Dim hiddenValueKey As String = String.Empty
        ' Maps HiddenValue to a label key. With a value outside 0–2 the key stays empty, no label
        ' matches, and every label is drawn normally.
        Select Case _valueSet.HiddenValue
            Case 0
                hiddenValueKey = "percent"
            Case 1
                hiddenValueKey = "number"
            Case 2
                hiddenValueKey = "solution"
        End Select
        For Each l As Components.XLabel In _labels
            If l.Key = hiddenValueKey Then
                l.DrawHiddenValue(graphics, offsetLeft, offsetTop, zoom, myStringFormat, _valueSet.HiddenValueStyle, drawKey, m_lineColor, toPrinter)
            Else
                l.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class

''' <summary>
''' Holds the numbers of one exercise. All its fields are value types, so MemberwiseClone gives an
''' independent copy.
''' </summary>
Public Class PercentAdvancedValueSet
    Implements ICloneable

    Private _number As Decimal
    Private _percent As Decimal
    Private _solution As Decimal
    Private _currency As Boolean
    Private _hiddenValueStyle As Integer
    Private _hiddenValue As Integer
    Private _widestPercent As Integer
    Private _widestNumber As Integer
    Private _widestAnswer As Integer

    Public Property Number() As Decimal
        Get
            Return _number
        End Get
        Set(ByVal value As Decimal)
            _number = value
        End Set
    End Property

    Public Property Percent() As Decimal
        Get
            Return _percent
        End Get
        Set(ByVal value As Decimal)
            _percent = value
        End Set
    End Property

    Public Property Solution() As Decimal
        Get
            Return _solution
        End Get
        Set(ByVal value As Decimal)
            _solution = value
        End Set
    End Property

    Public Property Currency() As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

    Public Property HiddenValueStyle() As Integer
        Get
            Return _hiddenValueStyle
        End Get
        Set(ByVal value As Integer)
            _hiddenValueStyle = value
        End Set
    End Property

    Public Property HiddenValue() As Integer
        Get
            Return _hiddenValue
        End Get
        Set(ByVal value As Integer)
            _hiddenValue = value
        End Set
    End Property

    Public Property WidestPercent() As Integer
        Get
            Return _widestPercent
        End Get
        Set(ByVal value As Integer)
            _widestPercent = value
        End Set
    End Property

    Public Property WidestNumber() As Integer
        Get
            Return _widestNumber
        End Get
        Set(ByVal value As Integer)
            _widestNumber = value
        End Set
    End Property

    Public Property WidestAnswer() As Integer
        Get
            Return _widestAnswer
        End Get
        Set(ByVal value As Integer)
            _widestAnswer = value
        End Set
    End Property

    Public Sub CalculateSolution()
        Dim percentDec As Decimal
        ' Turns the percent into a fraction before multiplying. For example, Percent 15 and Number
        ' 80 give 0.15 × 80 = 12.
        percentDec = Percent * 0.01
        Solution = percentDec * Number
    End Sub

    Public Function AcquireFormattedNumericValue() As String
        If Currency = True Then
            ' "C2" uses the current culture's currency symbol with two decimals. Otherwise the
            ' custom format shows up to 29 decimals and drops trailing zeros, so 12.50 prints as
            ' "12.5".
            Return Number.ToString("C2", CultureInfo.CurrentCulture)
        Else
            Return Number.ToString("0.#############################", CultureInfo.CurrentCulture)
        End If
    End Function

    Public Function AcquireFormattedPercent() As String
        ' The percent is never shown as currency, whatever the Currency flag says; it always gets
        ' a trailing "%".
        Return Utilities.NumberToCurrentCultureFormat(Me.Percent) & "%"
    End Function

    Public Function AcquireFormattedSolution() As String
        If Currency = True Then
            Return Solution.ToString("C2", CultureInfo.CurrentCulture)
        Else
            Return Solution.ToString("0.#############################", CultureInfo.CurrentCulture)
        End If
    End Function

    Public Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing = False Then
            writer.WriteStartElement("valueSet")
            ' Numbers are written with the invariant culture so a file saved under one locale
            ' reads back under another. HiddenValueStyle and the widest-width fields are not
            ' saved.
            writer.WriteAttributeString("number", Number.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("percent", Percent.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Solution.ToString(CultureInfo.InvariantCulture))
            ' The Boolean is converted to text implicitly, giving "True" or "False", which ReadXml
            ' converts back the same way.
            writer.WriteAttributeString("currency", Currency)
            writer.WriteAttributeString("hiddenValue", HiddenValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            ' Attributes are read by position, not by name, so they must appear in the exact order
            ' WriteXml writes them: number, percent, solution, currency, hiddenValue. The
            ' iterator's current navigator is left on the last attribute.
            iterator.Current.MoveToFirstAttribute()
            Number = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Percent = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Solution = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' The text is converted back to a Boolean implicitly, so any text other than a
            ' recognisable Boolean throws.
            Currency = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            HiddenValue = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

End Class
