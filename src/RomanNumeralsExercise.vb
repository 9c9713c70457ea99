' Builds, lays out, edits and saves one Roman numeral conversion exercise, drawn as a row of three
' far-aligned labels (question, equals, answer) with a line under the answer. CreateStructure must
' run first, since later steps look the labels and line up by key; RefreshStructureFormat fills
' text, fonts and colours, CalculateDimensions sizes the row, and SetLocationLeft and
' SetLocationTop place it. CalculateSolution does nothing: Edit derives the question and answer
' text from the entered number, and WriteXml stores that text directly.
Option Explicit On
Option Infer Off

Imports System.Xml
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyMath

Public Class RomanNumeralsExercise
    Inherits GeneralExercise

    'private fields
    Dim _valueSet As RomanNumeralsValueSet = New RomanNumeralsValueSet

    'properties
    Friend Property ValueSet() As RomanNumeralsValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As RomanNumeralsValueSet)
            _valueSet = value
        End Set
    End Property

    'constructors
    Sub New(ByVal valueSet As RomanNumeralsValueSet)
        Me.ValueSet = valueSet
    End Sub

    'public methods
    Public Overrides Sub CalculateSolution()
    End Sub

    Public Overrides Sub CreateStructure()
        'clear current labels and lines
        Labels.Clear()
        Lines.Clear()

        'create empty labels and lines in their logical order
        'outputs an aligned arithmetic question and solution with an answer line

        '---labels---
        Dim label As XLabel = New XLabel
        label.Alignment = StringAlignment.Far
        ' Labels are added in display order; SetLocationLeft and CalculateInnerWidthHorizontal
        ' walk them in this order, so inserting a label shifts everything after it.
        Labels.Add(label, "question")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "equals")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        Labels.Add(label, "answer")

        '---lines---
        Dim line As XLine = New XLine
        Lines.Add(line, "answerLine")
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, _
                                                ByVal keyColor As Color)
        'refresh labels font
        Dim index As Integer
        For Each item As XLabel In Labels
            Dim x As String = item.Key
            Select Case x
                Case "question"
                    item.Text = ValueSet.Question
                    index += 1
                    item.Font = font
                    ' Each label's size is recalculated after its text and font are set because
                    ' both affect it; only the answer label takes the key colour, the same one
                    ' ApplyKeyColorChange updates.
                    item.CalculateDimensions()
                    item.Color = color
                Case "equals"
                    item.Text = My.Resources.SymbolEquivalent
                    item.Font = font
                    item.Color = color
                    item.CalculateDimensions()
                Case "answer"
                    item.Text = ValueSet.Answer
                    item.Font = font
                    item.Color = keyColor
                    item.CalculateDimensions()
            End Select
        Next
        For Each item As XLine In Lines
            'refresh lines color
            item.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim index As Integer = 0
        Dim width As Integer = 0
        'sum the widths of all labels
        For index = 0 To Labels.Count - 1
            ' Each label contributes its width plus the same 2-pixel gap SetLocationLeft leaves,
            ' e.g. widths 30, 12 and 40 give an inner width of 88.
            width += Labels(index).Width
            'add gdi padding value
            width += 2
        Next
        'dynamic
        InnerWidth = width

        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0

        ' Height comes from the answer label alone; all three labels share one font and one top.
        height = Labels("answer").Height

        InnerHeight = height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Labels start right after the numbering area and advance by width plus 2, matching the
        ' inner width; the answer line runs from the answer label's left edge to the column's
        ' right edge.
        Dim graphXPos As Integer = left + ExerciseNumberingAreaWidth
        For Each item As XLabel In Labels
            item.Left = graphXPos
            graphXPos += item.Width + 2
        Next

        Lines("answerLine").X1 = Labels("answer").Left
        Lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        'labels
        For Each item As XLabel In Labels
            ' All labels share the exercise's top, and the answer line is drawn flat along the
            ' answer label's bottom, using the height that label last calculated.
            item.Top = Me.Top
        Next

        'lines
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        'label
        Labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean

        ' The Using block disposes the dialog on every return path. True is returned only for OK
        ' with non-empty text; the editor cancels an OK close unless the text parses as an
        ' Integer, so CInt gets a valid number.
        Using editor As RomanNumeralsEditor = New RomanNumeralsEditor
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = ValueSet.NumericValue
        If ValueSet.ArabicToRoman Then
            editor.Label1.Text = My.Resources.LabelValueArabic
        Else
            editor.Label1.Text = My.Resources.LabelValueRoman
        End If
        Dim dr As DialogResult = editor.ShowDialog
        If dr = Windows.Forms.DialogResult.OK Then
            If Not editor.TextBox1.Text = String.Empty Then
                ValueSet.NumericValue = CInt(editor.TextBox1.Text)
                ' The number is kept in NumericValue either way; the direction decides which side
                ' shows it and which shows the ConvertToRoman text, e.g. 14 in arabic-to-roman
                ' mode gives question "14" and the converted numeral as answer.
                If ValueSet.ArabicToRoman Then
                    'map text properties according to conversion
                    ValueSet.Question = ValueSet.NumericValue
                    ValueSet.Answer = Utilities.ConvertToRoman(ValueSet.NumericValue)
                Else
                    'map numeric properties according to conversion
                    ValueSet.Question = Utilities.ConvertToRoman(ValueSet.NumericValue)
                    ValueSet.Answer = ValueSet.NumericValue
                End If
                Return True
            End If
        End If
        Return False
        End Using

    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Answer
    End Function

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If Not writer Is Nothing Then
            ' The question and answer text are saved alongside the number, and arabicToRoman
            ' becomes "True" or "False" through implicit Boolean-to-String conversion.
            writer.WriteStartElement("exercise")

            writer.WriteStartElement("valueSet")
            'value set data
            writer.WriteAttributeString("numericValue", ValueSet.NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("question", ValueSet.Question)
            writer.WriteAttributeString("answer", ValueSet.Answer)
            writer.WriteAttributeString("arabicToRoman", ValueSet.ArabicToRoman)
            writer.WriteEndElement()

            writer.WriteEndElement()
        End If
        Return writer

    End Function

    ''' <summary>
    ''' The shallow copy would share ValueSet with the original, so it gets its own clone before o
    ''' is passed to the base class's Clone(o), whose result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        'shallow copy
        Dim o As RomanNumeralsExercise = CType(Me.MemberwiseClone(), RomanNumeralsExercise)
        'deep copy
        o.ValueSet = CType(ValueSet.Clone(), RomanNumeralsValueSet)
        o = CType(MyBase.Clone(o), RomanNumeralsExercise)
        Return o
    End Function
   
End Class
