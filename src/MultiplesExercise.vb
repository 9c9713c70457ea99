' Shows a number beside its answer, a string of multiples, written on an answer line, all laid out
' in one horizontal row. CreateStructure builds the two labels keyed "number" and "answer" and the
' line "answerLine". RefreshStructureFormat then fills in text, font and color and measures the
' labels, which CalculateDimensions and the SetLocation methods rely on for widths and heights.
' Edit changes the number through MultiplesEditor and recomputes the answer in the shared
' MultiplesValueSet. Clone gives the copy its own value set, collections and number label.
Option Strict On
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Items

Public Class MultiplesExercise
    Inherits Exercise
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Private _valueSet As New MultiplesValueSet
    ''' <summary>
    ''' The caller's value set is stored by reference, replacing the empty one created at field
    ''' initialisation, so later changes through either side are shared.
    ''' </summary>
    Public Sub New(ByVal valueSet As MultiplesValueSet)
        _valueSet = valueSet
    End Sub
    Public Overrides Sub CreateStructure()
        ' Both collections are cleared first, so calling this again rebuilds the structure instead
        ' of adding duplicate keys.
        _labels.Clear()
        _lines.Clear()
        Dim label01 As New XLabel()
        label01.Alignment = StringAlignment.Far
        _labels.Add(label01, "number")
        Dim label02 As New XLabel()
        label02.Alignment = StringAlignment.Near
        _labels.Add(label02, "answer")
        Dim line01 As New XLine()
        _lines.Add(line01, "answerLine")
    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        For Each label As XLabel In _labels
            Select Case label.Key
                Case "number"
                    ' "n0" gives group separators and no decimals in the current culture, e.g.
                    ' 12345 becomes "12,345" under en-US.
                    label.Text = _valueSet.NumericValue.ToString("n0", System.Globalization.CultureInfo.CurrentCulture)
                    label.Font = font
                    label.Color = color
                Case "answer"
                    label.Text = _valueSet.Solution
                    label.Font = font
                    label.Color = keyColor
                Case Else
                    'do nothing
            End Select
            ' Measuring after text and font are set gives valid Width and Height values for the
            ' layout methods that follow.
            label.CalculateDimensions()
        Next
        For Each line As XLine In _lines
            line.Color = color
        Next
    End Sub
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    Private Sub CalculateInnerWidthHorizontal()
        Dim indexLabel As Integer = 0
        Dim exerciseWidth As Integer = 0
        ' Each label adds its width plus 2, then 8 more is added at the end: with widths 40 and
        ' 100, InnerWidth is 40+2+100+2+8 = 152.
        For indexLabel = 0 To _labels.Count - 1
            exerciseWidth += _labels(indexLabel).Width
            exerciseWidth += 2
        Next
        exerciseWidth += 8
        ' to return the calculated value add it to the answer area
        InnerWidth = exerciseWidth
        'to return the calculated value add it to the number area
        OuterWidth = exerciseWidth + ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes from the answer label alone; both labels normally share the same font.
        InnerHeight = _labels.Item("answer").Height
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels.Item("answer").Width
    End Function
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Labels start 4 past the numbering area. The number label is followed by an 8 gap, and
        ' other labels by none: with left 10, numbering width 30 and number width 40, the number
        ' sits at 44 and the answer at 92.
        Dim reference As Integer = left + ExerciseNumberingAreaWidth + 4
        For Each label As XLabel In _labels
            If label.Key = "number" Then
                label.Left = reference
                reference += label.Width + 8
            Else
                label.Left = reference
                reference += label.Width
            End If
        Next
        ' The answer line runs from the answer label's left edge to the right edge of the column,
        ' so it can be longer than the answer text.
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For Each label As XLabel In _labels
            ' Every label takes the exercise's Top after the base class has set it.
            label.Top = Me.Top
        Next
        ' Both ends sit at the answer label's bottom edge, keeping the line horizontal as an
        ' underline.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels("answer").Color = keyColor
    End Sub
    Public Overrides Function Edit() As Boolean
        ' Using disposes the dialog even when Return leaves from inside the block.
        Using dialog As New MultiplesEditor
        dialog.GroupBox1.Text = ExerciseNumber.Text
        dialog.TextBox1.Text = CStr(_valueSet.NumericValue)
        Dim result As DialogResult = dialog.ShowDialog()
        If result = DialogResult.OK Then
            If Not dialog.TextBox1.Text = String.Empty Then
                ' CInt depends on the dialog having refused an OK close for text that does not
                ' parse as an Integer.
                _valueSet.NumericValue = CInt(dialog.TextBox1.Text)
                ' The new solution reaches the answer label only on the next
                ' RefreshStructureFormat.
                _valueSet.CalculateSolution()
                Return True
            Else
                Return False
            End If
        End If
        End Using
        Return False
    End Function
    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next
        For Each line As XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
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
    ''' MemberwiseClone alone would share the value set, the collections and the number label. Each
    ''' is replaced with its own Clone so that edits to the copy do not alter the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedObject As MultiplesExercise
        clonedObject = CType(Me.MemberwiseClone(), MultiplesExercise)
        clonedObject._valueSet = CType(_valueSet.Clone, MultiplesValueSet)
        clonedObject._labels = CType(_labels.Clone(), XLabelCollection)
        clonedObject._lines = CType(_lines.Clone(), XLineCollection)
        clonedObject.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
        Return clonedObject
    End Function
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        'draw the number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        'draw the labels
        For Each label As XLabel In _labels
            ' The answer is drawn only when drawKey is set, while the answer line is still drawn
            ' when visible, leaving a blank to fill in.
            If label.Key = "answer" Then
                If drawKey = True Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next
        'draw the lines
        For Each line As XLine In _lines
            If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
End Class

''' <summary>
''' Holds the number, how many multiples to list, and the resulting solution string.
''' </summary>
Public Class MultiplesValueSet
    Implements ICloneable
    Private _numericValue As Integer
    Private _solution As String
    Private _numberOfMultiples As Integer
    Public Property NumericValue As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
        End Set
    End Property
    Public Property Solution As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property
    Public Property NumberOfMultiples As Integer
        Get
            Return _numberOfMultiples
        End Get
        Set(ByVal value As Integer)
            _numberOfMultiples = value
        End Set
    End Property
    Public Sub CalculateSolution()
        ' Solution is derived from NumericValue and NumberOfMultiples and is not updated
        ' automatically. This must be called again after either of them changes.
        Dim multiples As String = Utilities.GetMultiples(NumericValue, NumberOfMultiples)
        Me.Solution = multiples
    End Sub
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps the stored number independent of the locale. Only
            ' numericValue is written, so NumberOfMultiples and Solution must be restored or
            ' recomputed after reading.
            writer.WriteAttributeString("numericValue", NumericValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Reads the first attribute of the current node, which WriteXml makes numericValue.
            ' Solution is left stale until CalculateSolution is called.
            iterator.Current.MoveToFirstAttribute()
            NumericValue = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If
    End Sub
    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy suffices because the fields are Integers and an immutable String.
        Return MemberwiseClone()
    End Function
End Class
