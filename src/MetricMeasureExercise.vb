' Lays out and draws one metric conversion exercise as a row of labels (question, equivalence
' symbol, answer and the converted unit's abbreviation) with an answer line underneath.
' CreateStructure builds the labels and line, and RefreshStructureFormat fills in their text,
' fonts and colours from the value set. CalculateDimensions sums the label sizes, and
' SetLocationLeft and SetLocationTop place everything, so these calls need to run in that order
' before Draw. Edit opens MetricMeasureEditor to change the original value and recalculates the
' solution.
Option Explicit On
Option Infer Off
Option Strict On

Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports System.Xml

Public Class MetricMeasureExercise
    Inherits Exercise

    ''' <summary>
    ''' Labels and lines are looked up by the keys given in CreateStructure, and SetLocationLeft
    ''' places labels in the order this collection enumerates them.
    ''' </summary>
    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection

    '  Variable to track if the user wants to have the unit symbols shown
    Private m_showUnitSymbols As Boolean

    Private _valueSet As New MetricMeasureValueSet
    Friend Property ValueSet() As MetricMeasureValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As MetricMeasureValueSet)
            _valueSet = value
        End Set
    End Property

    Public Sub New(ByVal valueSet As MetricMeasureValueSet)
        Me.ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        ' Clearing first lets the structure be rebuilt without adding duplicate keys.
        m_labels.Clear()
        m_lines.Clear()

        '  Question Label
        Dim label As New XLabel
        label.Alignment = StringAlignment.Far
        m_labels.Add(label, "question")

        '  Equival Symbol
        label = New XLabel
        label.Alignment = StringAlignment.Far
        m_labels.Add(label, "equals")

        '  Solution Label
        label = New XLabel
        label.Alignment = StringAlignment.Far
        m_labels.Add(label, "answer")

        '  Unit Symbol Label
        label = New XLabel
        label.Alignment = StringAlignment.Far
        m_labels.Add(label, "symbol")

        '  Answer Line
        Dim line As New XLine
        m_lines.Add(line, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal showUnitSymbols As Boolean)
        If font Is Nothing Then
            ' With no font supplied, every label falls back to a 12-point sans-serif font.
            font = FontUtilities.GetFullStyleSansSerifFont(12.0!)
        End If

        Me.Color = color
        m_showUnitSymbols = showUnitSymbols

        For Each xl As XLabel In m_labels
            Select Case xl.Key
                Case "question"
                    xl.Text = ValueSet.FormattedQuestion
                    xl.Font = font
                    xl.CalculateDimensions()
                    xl.Color = color

                Case "equals"
                    xl.Text = My.Resources.SymbolEquivalent
                    xl.Font = font
                    xl.Color = color
                    xl.CalculateDimensions()

                Case "symbol"
                    xl.Text = Me.ValueSet.ConvertedUnit.Abbreviation
                    xl.Font = font
                    xl.Color = color
                    xl.CalculateDimensions()

                Case "answer"
                    xl.Text = ValueSet.FormattedSolution
                    xl.Font = font
                    ' Only the answer takes the key colour; ApplyKeyColorChange later recolours
                    ' just this label.
                    xl.Color = keyColor
                    xl.CalculateDimensions()
            End Select
        Next

        For Each line As XLine In m_lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = 0
        For i As Integer = 0 To m_labels.Count - 1
            ' Each label adds its width plus a 2-pixel gap, matching the spacing in
            ' SetLocationLeft; widths 40, 10, 30 and 12 give 98, and the outer width adds the
            ' numbering area to that.
            width += m_labels(i).Width()
            width += 2
        Next
        InnerWidth = width
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' All labels share one top and one font, so the question label's height stands for the
        ' whole row.
        InnerHeight = m_labels("question").Height()
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' Answer and symbol widths together give the space the answer part of the row needs.
        Return m_labels("answer").Width + m_labels("symbol").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim xLocal As Integer

        xLocal = CInt(left + ExerciseNumberingAreaWidth)
        ' Labels run left to right after the numbering area with 2-pixel gaps, in the order
        ' CreateStructure added them.
        For Each l As XLabel In m_labels
            l.Left = xLocal
            xLocal = CInt(xLocal + l.Width + 2)
        Next

        ' The symbol is then pinned to the column's right edge: with left 100, columnWidth 300 and
        ' a symbol 20 wide, it sits at 380.
        m_labels("symbol").Left = CInt(left + columnWidth - m_labels("symbol").Width)

        m_lines("answerLine").X1 = m_labels("answer").Left()
        ' The answer line runs from the answer label's left edge to the column's right edge, under
        ' both answer and symbol; in the example above it ends at 400.
        m_lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        For Each l As XLabel In m_labels
            l.Top = Me.Top
        Next

        ' Both ends sit at the bottom of the answer label, so the line is horizontal and
        ' underlines the answer.
        m_lines("answerLine").Y1 = m_labels("answer").Top + m_labels("answer").Height()
        m_lines("answerLine").Y2 = m_labels("answer").Top + m_labels("answer").Height()
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        m_labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Using dlg As New MetricMeasureEditor
            dlg.GroupBox1.Text = ExerciseNumber.Text
            ' CStr formats the value in the current culture, which is the culture the editor's
            ' validation and the CDec below parse with.
            dlg.TextBox1.Text = CStr(ValueSet.OriginalUnit.Value)

            Dim result As DialogResult = dlg.ShowDialog()
            ' The editor refuses an OK close unless the text is a non-negative number, so the
            ' conversion below gets validated input.
            If result = DialogResult.OK Then
                If dlg.TextBox1.Text <> String.Empty Then
                    ValueSet.OriginalUnit.Value = CDec(dlg.TextBox1.Text)
                    ' The converted value depends on the original, so it is recalculated right
                    ' after the change, and True is returned only on this path.
                    ValueSet.CalculateSolution()
                    Return True
                Else
                    Return False
                End If
            End If
        End Using
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return Utilities.NumberToCurrentCultureFormat(ValueSet.ConvertedUnit.Value)
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        For Each line As XLine In m_lines
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        For Each line As XLine In m_lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each l As XLabel In m_labels
            l.Top += topAdjustment
        Next

        For Each line As XLine In m_lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies references only, so the value set, label and line collections and
        ' exercise number are replaced by their own clones; otherwise editing or moving the copy
        ' would change the original.
        Dim exercise As MetricMeasureExercise = CType(MemberwiseClone(), MetricMeasureExercise)
        exercise.ValueSet = CType(ValueSet.Clone, MetricMeasureValueSet)
        exercise.m_labels = CType(m_labels.Clone, XLabelCollection)
        exercise.m_lines = CType(m_lines.Clone, XLineCollection)
        exercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
        Return exercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
        ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        '  Generic code
        For Each label As XLabel In m_labels
            '  Add some specific stuff
            If label.Key = "answer" Then
                ' The answer is drawn only for the answer key, but the line below is drawn
                ' whenever it is visible, so without the key the line shows as an empty blank.
                If drawKey = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            ElseIf label.Key = "symbol" Then
                ' The abbreviation label is always laid out and sized, but it is painted only when
                ' unit symbols were enabled in RefreshStructureFormat.
                If m_showUnitSymbols = True Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        '  Generic code
        For Each line As XLine In m_lines
            If line.Visible = True Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

End Class
