' Shows a "percent of a number equals a solution" exercise as five right-aligned labels in one
' row, with one of the three values drawn as hidden, and keeps those numbers in
' PercentBasicValueSet. Calls run in a set order: CreateStructure builds the labels,
' RefreshStructureFormat fills and measures them, CalculateDimensions sums their sizes, and the
' SetLocation methods place them before Draw. Edit passes the values through the
' PercentBasicEditor dialog and then recomputes the solution. PercentBasicValueSet formats its
' values with the current culture but writes them to XML with the invariant culture.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Drawing
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6.Properties
Imports System.Xml
Imports System.Globalization

Public Class PercentBasicExercise
    Inherits Exercise

#Region " MEMBERS "

    ''' <summary>
    ''' Keyed labels whose insertion order is also their left-to-right order; both the width sum and
    ''' SetLocationLeft walk them by that order.
    ''' </summary>
    Private _labels As New XLabelCollection
    ''' <summary>
    ''' Replaced in the constructor by the caller's value set, which is shared by reference, so Edit
    ''' changes the caller's object too.
    ''' </summary>
    Private _valueSet As New PercentBasicValueSet

    ''' <summary>
    ''' Text colour captured by RefreshStructureFormat and reused by Draw as the line colour of the
    ''' hidden value.
    ''' </summary>
    Private m_lineColor As Color

#End Region

#Region " CONSTRUCTION "

    Sub New(ByVal valueSet As PercentBasicValueSet)
        Me._valueSet = valueSet
    End Sub

#End Region

#Region " EXERCISE PARTS "
    ''' <summary>
    ''' Clear makes this repeatable; the five keys added here are the ones every later lookup and
    ''' Select Case uses, so renaming one breaks those lookups.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Me._labels.Clear()
        Dim item As XLabel

        item = New XLabel
        item.Alignment = StringAlignment.Far
        Me._labels.Add(item, "percent")

        item = New XLabel
        item.Alignment = StringAlignment.Far
        Me._labels.Add(item, "operand")

        item = New XLabel
        item.Alignment = StringAlignment.Far
        Me._labels.Add(item, "number")

        item = New XLabel
        item.Alignment = StringAlignment.Far
        Me._labels.Add(item, "equals")

        item = New XLabel
        item.Alignment = StringAlignment.Far
        Me._labels.Add(item, "solution")
    End Sub

#End Region

#Region " INTERFACE IMPLEMENTATION "

    ''' <summary>
    ''' Must follow CreateStructure; font and colour are set on each label before its
    ''' CalculateDimensions so the measured size matches what will be drawn.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        Me.m_lineColor = color

        For Each item As XLabel In Me._labels
            Select Case item.Key
                Case "percent"
                    item.Text = Me._valueSet.FormattedPercent()
                Case "operand"
                    ' Trim means a setting that is only whitespace falls back to the resource
                    ' symbol.
                    If FormWorkspace.AppSettings.MultiplicationOfFormat.Trim <> String.Empty Then
                        item.Text = FormWorkspace.AppSettings.MultiplicationOfFormat
                    Else
                        item.Text = My.Resources.SymbolOf
                    End If
                Case "number"
                    item.Text = Me._valueSet.FormattedNumericValue()
                Case "equals"
                    item.Text = My.Resources.SymbolEquivalent
                Case "solution"
                    item.Text = Me._valueSet.FormattedSolution()
                Case Else
            End Select

            item.Font = font
            item.Color = color
            item.KeyColor = keyColor
            item.CalculateDimensions()
        Next
    End Sub
    ''' <summary>
    ''' 0 means percent, 1 means number and 2 means solution, matching Draw and
    ''' AcquireFormattedSolution.
    ''' </summary>
    Public Function AcquireHiddenValue() As Integer
        Return Me._valueSet.HiddenValue
    End Function

    ''' <summary>
    ''' Top has already been set for the left most column
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        ' set the width and height of the exercise
        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Adds a 2-pixel gap after every label, the same gap SetLocationLeft uses; e.g. widths 30, 10,
    ''' 40, 10 and 50 give 140 + 10 = 150, plus the numbering area for the outer width.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim counter As Integer = 0
        Dim labelWidth As Integer = 0

        For counter = 0 To Me._labels.Count - 1
            labelWidth += Me._labels(counter).Width
            labelWidth += 2
        Next
        Me.InnerWidth = labelWidth
        Me.OuterWidth = labelWidth + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the solution label's height is used, so the exercise is one label high.
        Me.InnerHeight = Me._labels("solution").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return Me._labels("solution").Width
    End Function

    Public Function PercentLabelWidth() As Integer
        Return Me._labels("percent").Width
    End Function
    
    Public Function NumberLabelWidth() As Integer
        Return Me._labels("number").Width
    End Function
    
    ''' <summary>
    ''' These setters let a caller widen labels, e.g. to line up columns; later width sums and
    ''' positions read whatever width is set here.
    ''' </summary>
    Public Sub SetAnswerLabelWidth(ByVal width As Integer)
        Me._labels("solution").Width = width
    End Sub
    Public Sub SetPercentLabelWidth(ByVal width As Integer)
        Me._labels("percent").Width = width
    End Sub
    
    Public Sub SetNumberLabelWidth(ByVal width As Integer)
        Me._labels("number").Width = width
    End Sub
    
    ''' <summary>
    ''' Places labels after the numbering area, each 2 pixels after the previous one; e.g. left 100,
    ''' numbering width 20 and widths 30 then 10 give lefts 120, 152 and 164.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim label As XLabel
        Dim itemLeft As Integer = left + Me.ExerciseNumberingAreaWidth

        For Each label In Me._labels
            label.Left = itemLeft
            itemLeft += (label.Width + 2)
        Next
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Dim label As XLabel
        For Each label In Me._labels
            ' Each label takes the exercise's Top, which the base call has just set.
            label.Top = Me.Top
        Next
    End Sub
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Dim label As XLabel
        For Each label In Me._labels
            label.KeyColor = keyColor
        Next
    End Sub

    ''' <summary>
    ''' Only the three value labels can be the hidden one, so only they receive answer-line options;
    ''' operand and equals are left as they are.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Common.AnswerLineProperties)
        For Each item As XLabel In Me._labels
            Select Case item.Key
                Case "solution", "percent", "number"
                    item.AnswerLineOptions = answerLineOptions
                Case Else
                    'Do nothing
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The editor's FormClosing refuses an OK close unless both boxes parse as Int32, so the
    ''' conversions below get valid integers; any other result, or an empty percent box, returns
    ''' False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New PercentBasicEditor()
        With editor
            .GroupBox1.Text = Me.ExerciseNumber.Text
            .TextBox1.Text = Me._valueSet.Percent
            .TextBox2.Text = Me._valueSet.NumericValue
        End With

        Dim returnValue As System.Windows.Forms.DialogResult = editor.ShowDialog()

        If returnValue = System.Windows.Forms.DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                Me._valueSet.Percent = CType(editor.TextBox1.Text, Integer)
                Me._valueSet.NumericValue = CType(editor.TextBox2.Text, Integer)
                ' Solution is stored rather than derived, so it must be recomputed after either
                ' input changes; label texts only change when RefreshStructureFormat runs again.
                Me._valueSet.CalculateSolution()
                Return True
            End If
        Else
            Return False
        End If

        Return False
        End Using
    End Function
    ''' <summary>
    ''' Returns the text of whichever value is hidden; a HiddenValue outside 0 to 2 gives an empty
    ''' string.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Select Case Me._valueSet.HiddenValue
            Case 0
                Return Me._valueSet.FormattedPercent()
            Case 1
                Return Me._valueSet.FormattedNumericValue()
            Case 2
                Return Me._valueSet.FormattedSolution()
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Shifts every label by the same amount as the base position so the row keeps its layout.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        Dim item As XLabel
        For Each item In Me._labels
            item.Left = item.Left + leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Same as the horizontal shift, applied to Top.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        Dim item As XLabel
        For Each item In Me._labels
            item.Top = item.Top + topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone would share the value set, label collection and number with the original, so
    ''' each is replaced with the result of its own Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newItem As PercentBasicExercise = MyBase.MemberwiseClone
        newItem._valueSet = Me._valueSet.Clone
        newItem._labels = Me._labels.Clone
        newItem.ExerciseNumber = Me.ExerciseNumber.Clone

        Return newItem
    End Function

#End Region

#Region " DRAW "
    ''' <summary>
    ''' If HiddenValue is outside 0 to 2, hiddenKey stays empty, no label key matches it, and every
    ''' label is drawn normally.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        Dim hiddenKey As String = String.Empty
        Select Case Me._valueSet.HiddenValue
            Case 0
                hiddenKey = "percent"
            Case 1
                hiddenKey = "number"
            Case 2
                hiddenKey = "solution"
        End Select

        For Each item As XLabel In Me._labels
            If item.Key = hiddenKey Then
                ' The hidden label is drawn with the value set's HiddenValueStyle and the colour
                ' saved in RefreshStructureFormat.
                item.DrawHiddenValue(graphics, offsetLeft, offsetTop, _
                    zoom, myStringFormat, Me._valueSet.HiddenValueStyle, _
                    drawKey, Me.m_lineColor, toPrinter)
            Else
                item.Draw(graphics, offsetLeft, offsetTop, zoom, _
                    myStringFormat, drawKey, toPrinter)
            End If
        Next
    End Sub
#End Region

#Region " XML WRITER "

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

End Class

Public Class PercentBasicValueSet
    Implements ICloneable

#Region " MEMBERS "
    Private _numericValue As Integer
    Private _percent As Integer
    ''' <summary>
    ''' Held as Double because a percent of an integer can be fractional.
    ''' </summary>
    Private _solution As Double
    Private _currency As Boolean
    Private _hiddenValueStyle As Integer

    ' Indicates which value is hidden
    Private _hiddenValue As Integer
    ''' <summary>
    ''' Set and read only through its property here; no code in this class computes it.
    ''' </summary>
    Private _widestPercent As Integer
    Private _widestNumber As Integer
    Private _widestAnswer As Integer

#End Region

#Region " Construction "
    Public Sub New()

    End Sub

#End Region

#Region " PROPERTIES "

    Public Property NumericValue() As Integer
        Get
            Return Me._numericValue
        End Get
        Set(ByVal value As Integer)
            Me._numericValue = value
        End Set
    End Property

    Public Property Percent() As Integer
        Get
            Return Me._percent
        End Get
        Set(ByVal value As Integer)
            Me._percent = value
        End Set
    End Property

    Public Property Solution() As Double
        Get
            Return Me._solution
        End Get
        Set(ByVal value As Double)
            Me._solution = value
        End Set
    End Property

    Public Property Currency() As Boolean
        Get
            Return Me._currency
        End Get
        Set(ByVal value As Boolean)
            Me._currency = value
        End Set
    End Property

    Public Property HiddenValueStyle() As Integer
        Get
            Return Me._hiddenValueStyle
        End Get
        Set(ByVal value As Integer)
            Me._hiddenValueStyle = value
        End Set
    End Property

    Public Property HiddenValue() As Integer
        Get
            Return Me._hiddenValue
        End Get
        Set(ByVal value As Integer)
            Me._hiddenValue = value
        End Set
    End Property

    Public Property WidestPercent() As Integer
        Get
            Return Me._widestPercent
        End Get
        Set(ByVal value As Integer)
            Me._widestPercent = value
        End Set
    End Property

    Public Property WidestNumber() As Integer
        Get
            Return Me._widestNumber
        End Get
        Set(ByVal value As Integer)
            Me._widestNumber = value
        End Set
    End Property

    Public Property WidestAnswer() As Integer
        Get
            Return Me._widestAnswer
        End Get
        Set(ByVal value As Integer)
            Me._widestAnswer = value
        End Set
    End Property

#End Region

#Region " METHODS "

    ''' <summary>
    ''' The product is computed in Double, so large inputs cannot overflow Integer; e.g. Percent 25
    ''' and NumericValue 40 give about 0.25 × 40 = 10.
    ''' </summary>
    Public Sub CalculateSolution()
        ' Formula: Answer = (Percent * 0.01) * Number
        Dim a As Double

        a = ((Me.Percent) * 0.01) * Me.NumericValue

        Me.Solution = a
    End Sub

    ''' <summary>
    ''' uses current culture
    ''' </summary>
    Public Function FormattedNumericValue() As String
        ' outputs the value according to format defined in the language
        ' then delimited according to the thousands specified in the language
        If Me.Currency Then
            ' "C2" adds the culture's currency symbol and two decimals; "n0" adds group separators
            ' and no decimals, e.g. 1234 becomes "1,234" under en-US.
            Return Me.NumericValue.ToString("C2", CultureInfo.CurrentCulture)
        Else
            Return Me.NumericValue.ToString("n0", CultureInfo.CurrentCulture)
        End If
    End Function

    ''' <summary>
    ''' uses current culture
    ''' </summary>
    Public Function FormattedPercent() As String
        ' The percent sign is appended literally, after a number formatted like the numeric value,
        ' not through the culture's percent pattern.
        Return Me.Percent.ToString("n0", CultureInfo.CurrentCulture) & "%"
    End Function

    ''' <summary>
    ''' uses current culture
    ''' </summary>
    Public Function FormattedSolution() As String

        If Me.Currency Then
            Return Me.Solution.ToString("C2", CultureInfo.CurrentCulture)
        Else
            ' Shows up to 29 decimal places with no trailing zeros and no group separator, e.g.
            ' 12.5 gives "12.5" and 10 gives "10".
            Return Me.Solution.ToString("0.#############################", CultureInfo.CurrentCulture)
        End If
    End Function

#End Region

#Region " XMLWRITER "
    ''' <remarks>The writer should be positioned on a string element.  After calling the method 
    ''' the writer will be at the end of the string element</remarks>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' The attribute order written here is the order ReadXml reads by position.
        ' HiddenValueStyle and the Widest values are not saved.
        If writer Is Nothing = False Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("numericValue", Me.NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("percent", Me.Percent.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Me.Solution.ToString(CultureInfo.InvariantCulture))
            ' Currency is converted to String by the implicit Boolean conversion, giving "True" or
            ' "False", which ReadXml's CType turns back into a Boolean.
            writer.WriteAttributeString("currency", Me.Currency)
            writer.WriteAttributeString("hiddenValue", Me.HiddenValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()  'valueSet
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Attributes are read by position, not by name: numericValue, percent, solution, currency,
    ''' then hiddenValue, so any change to the writer's order must be made here too.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing = False Then
            ' This moves the navigator of the iterator's current node, not the iterator itself.
            iterator.Current.MoveToFirstAttribute()

            Me.NumericValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Percent = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Me.Solution = Double.Parse(iterator.Current.Value, CultureInfo.InvariantCulture)

            iterator.Current.MoveToNextAttribute()
            Me.Currency = CType(iterator.Current.Value, Boolean)

            iterator.Current.MoveToNextAttribute()
            Me.HiddenValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' A shallow copy is enough here because every field is an Integer, Double or Boolean.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function
End Class
