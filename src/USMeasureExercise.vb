' Lays out and draws one US measure conversion exercise as a single row: question, equivalence
' sign, answer and unit abbreviation, with an answer line under the answer. CreateStructure must
' run first to build the keyed labels and line. RefreshStructureFormat then fills their text, font
' and colour from ValueSet, CalculateDimensions measures them, and SetLocationLeft and
' SetLocationTop place them. The Adjust methods shift items that are already placed. Edit changes
' the original value through USMeasureEditor and recalculates the solution.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms.Design
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties

Public Class USMeasureExercise : Inherits Exercise

#Region "Fields and Properties"
    ''' <summary>
    ''' Labels and lines are looked up by string key ("question", "answer", "answerLine", ...)
    ''' throughout layout and drawing.
    ''' </summary>
    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    Friend Property ValueSet As USMeasureValueSet = New USMeasureValueSet
#End Region

#Region "Constructors and Destructors"
    Public Sub New(ByVal valueSet As USMeasureValueSet)
        Me.ValueSet = valueSet
    End Sub
#End Region

#Region "Methods: Exercise"

#Region "Initialization"
    ''' <summary>
    ''' Clearing first stops repeated calls from adding duplicate keys; the order of Add is the
    ''' left-to-right order SetLocationLeft uses.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        _labels.Clear()
        _lines.Clear()

        Dim label As New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "question")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "equals")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "answer")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "symbol")

        Dim line As New XLine()
        _lines.Add(line, "answerLine")

    End Sub

    ''' <summary>
    ''' A Nothing font falls back to a 12-point sans-serif font; only the answer label takes
    ''' keyColor, so the key can be coloured apart from the rest.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        Me.Color = color

        For Each label As XLabel In _labels
            Select Case label.Key
                Case "question"
                    label.Text = ValueSet.FormattedQuestion
                    label.Font = font
                    label.CalculateDimensions()
                    label.Color = color
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "symbol"
                    label.Text = ValueSet.ConvertedUnit.Abbreviation
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "answer"
                    label.Text = ValueSet.FormattedSolution
                    label.Font = font
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next label

        Dim line As XLine
        For Each line In _lines
            line.Color = color
        Next line

    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    
    ''' <summary>
    ''' Each label contributes its width plus a 2-pixel gap, plus one final gap. For example, widths
    ''' 40, 10, 30 and 15 give 95 + 8 + 2 = 105 inner, and the outer width adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = 0
        For n As Integer = 0 To _labels.Count - 1
            width += _labels(n).Width
            width += 2  'buffer
        Next n
        width += 2  'buffer
        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub
    
    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes from the question label alone; RefreshStructureFormat gives every label the
        ' same font.
        InnerHeight = _labels("question").Height
    End Sub
#End Region

#Region "Drawing and Formatting"
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width + _labels("symbol").Width
    End Function
    
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Labels are placed from just right of the numbering area with 2-pixel gaps, then the
        ' symbol is pushed flush to the column's right edge. For example, left 100, column width
        ' 300 and symbol width 20 give symbol.Left = 380 and line X2 = 400, so the line spans from
        ' the answer under the symbol.
        Dim x As Integer = left + Me.ExerciseNumberingAreaWidth
        For Each label As XLabel In _labels
            label.Left = x
            x += label.Width + 2
        Next label
        _labels("symbol").Left = left + columnWidth - _labels("symbol").Width
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For Each label As XLabel In _labels
            label.Top = Me.Top
        Next
        ' Equal Y values make the answer line horizontal, sitting on the bottom edge of the answer
        ' label.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub
    
    ''' <summary>
    ''' Only the answer label carries the key colour, matching RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels("answer").Color = keyColor
    End Sub
#End Region

#Region "Execution"
    ''' <summary>
    ''' The Using block disposes the editor on both return paths. True is returned only for an OK
    ''' close with non-empty text; the editor's own closing check has already rejected non-numbers
    ''' and negatives, so CDec gets a parseable value.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New USMeasureEditor
        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        editor.TextBox1.Text = ValueSet.OriginalUnit.Value

        Dim result As DialogResult = editor.ShowDialog()
        If result = DialogResult.OK AndAlso editor.TextBox1.Text <> String.Empty Then
            Me.ValueSet.OriginalUnit.Value = CDec(editor.TextBox1.Text)
            Me.ValueSet.CalculateSolution()
            Return True
        End If
        Return False
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.FormattedSolution
    End Function

    ''' <summary>
    ''' The same visibility, colour, dash style and width go to every line in _lines.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        For Each line As XLine In _lines
            With line
                .Visible = answerLineOptions.MyAnswerLineVisibility
                .Color = answerLineOptions.MyAnswerLineColor
                .DashStyle = answerLineOptions.MyAnswerLineDashStyle
                .Width = answerLineOptions.MyAnswerLineWidth
            End With
        Next
    End Sub
    
    ''' <summary>
    ''' Labels and both line endpoints move by the same offset, so relative positions from
    ''' SetLocationLeft are kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next label
        For Each line As XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next line
    End Sub
    
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next label
        For Each line As XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next line
    End Sub
    
    ''' <summary>
    ''' MemberwiseClone leaves reference fields pointing at the original's objects, so the value
    ''' set, both collections and the numbering label are each replaced with the result of their own
    ''' Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim exercise As USMeasureExercise = CType(Me.MemberwiseClone(), USMeasureExercise)
        exercise.ValueSet = CType(Me.ValueSet.Clone(), USMeasureValueSet)
        exercise._labels = CType(Me._labels.Clone(), XLabelCollection)
        exercise._lines = CType(Me._lines.Clone(), XLineCollection)
        exercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)
        Return exercise
    End Function
#End Region

#Region "Drawing"
    ''' <summary>
    ''' The numbering is drawn first; the answer label is drawn only when drawKey is set, while a
    ''' visible answer line is drawn either way.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each label As XLabel In _labels
            If label.Key = "answer" Then
                If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next label

        For Each line As XLine In _lines
            If line.Visible Then line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next line
    End Sub
#End Region

#Region "XML"
    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
#End Region

#End Region

End Class
