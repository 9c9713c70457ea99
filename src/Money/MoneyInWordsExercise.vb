' Lays out a money exercise that shows an amount as a figure beside the same amount in words, with
' the answer half hidden unless the key is drawn. CreateStructure builds two labels keyed "number"
' and "expanded" and one answer line. RefreshStructureFormat fills the labels from ValueSet and
' colours the answer. The dimension methods size the labels, CreateExpandedLines adds writing
' lines under the words, and SetLocationLeft and SetLocationTop place everything. The labels are
' looked up by key, so CreateStructure must run before any other layout method. Throughout,
' ValueSet.SolutionIsNumber decides which label is the answer.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items

Namespace Money
Public Class MoneyInWordsExercise
    Inherits Exercise
    Private m_labels As New XLabelCollection
    Private m_lines As New XLineCollection
    Private m_expandedLines As New XLineCollection
    ''' <summary>
    ''' Set by the constructor; Clone gives each copy its own clone of it.
    ''' </summary>
    Friend Property ValueSet() As New MoneyInWordsValueSet
    ''' <summary>
    ''' SetLocationLeft uses this value, not the number label's own width, both to offset the words
    ''' label and to size the number answer line.
    ''' </summary>
    Public Property NumberLabelWidth() As Integer
    Sub New(ByVal valueSet As MoneyInWordsValueSet)
        Me.ValueSet = valueSet
    End Sub
    Public Overrides Sub CreateStructure()

        'Clear structure:
        m_labels.Clear()
        m_lines.Clear()

        'number label:
        Dim label As New XLabel
        label.Alignment = StringAlignment.Near
        ' Draw compares label keys with "number" and "expanded" to decide which label to hide, so
        ' these keys must not change.
        m_labels.Add(label, "number")

        'expanded label:
        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "expanded")

        'number line:
        Dim line As New XLine
        ' This is the only line in m_lines, and it is active only when the number is the answer.
        m_lines.Add(line, "numberLine")
    End Sub
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)

        'Check for bad value:
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

        'Set text:
        MyBase.Color = color
        ' The text is set before the loop calls CalculateDimensions, so the sizes reflect both the
        ' new text and the new font.
        m_labels("number").Text = Me.ValueSet.Standard
        m_labels("expanded").Text = Me.ValueSet.Words
        For Each label As XLabel In m_labels
            label.Font = font
            label.CalculateDimensions()
            label.Color = color
        Next

        'color:
        If ValueSet.SolutionIsNumber Then
            ' Only the answer label gets keyColor; the other label keeps the plain colour set in
            ' the loop above.
            m_labels("number").Color = keyColor
            m_lines("numberLine").Active = True
        Else
            m_labels("expanded").Color = keyColor
            m_lines("numberLine").Active = False
        End If
        ' These plain colours can later be replaced by SetAnswerLineOptions.
        For Each line As XLine In m_lines
            line.Color = color
        Next
    End Sub
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    ''' <summary>
    ''' The words label is narrowed to the column minus the numbering area, and its height is
    ''' recomputed so the text wraps to fit; the inner height then follows the wrapped label.
    ''' </summary>
    Public Overrides Sub ReCalculateDimensions(ByVal columnWidth As Integer)

        'Recalculate height:
        m_labels("expanded").Width = columnWidth - MyBase.ExerciseNumberingAreaWidth
        m_labels("expanded").CalculateHeight()

        'recalculate others:
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    ''' <summary>
    ''' Builds one writing line per number-label height of the words label, plus one more; when the
    ''' number is the answer, the list is left empty. It reads label heights, so the labels must be
    ''' measured first. For example, a number height of 19 gives lineHeight 20, and a words height
    ''' of 45 gives 45 \ 20 = 2, so the loop from 0 to 2 makes three lines.
    ''' </summary>
    Public Sub CreateExpandedLines()
        m_expandedLines.Clear()
        If Not ValueSet.SolutionIsNumber Then

            'How many lines?
            Dim lineHeight As Integer = m_labels("number").Height + 1
            Dim originalExpandedHeight As Integer = m_labels("expanded").Height
            Dim myLineCount As Integer = originalExpandedHeight \ lineHeight

            'Create line:
            For n As Integer = 0 To myLineCount
                Dim line As New XLine
                line.Color = Me.Color
                m_expandedLines.Add(line)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Treats the labels as one row. For example, widths 60 and 200 give 60 + 2 + 200 + 2 = 264 for
    ''' the inner width, and the outer width adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        'Measure width of horizontal arrangement:
        Dim width As Integer
        For Each label As XLabel In m_labels
            width += label.Width
            width += 2
        Next

        'Define InnerWidth:
        MyBase.InnerWidth = width
        MyBase.OuterWidth = width + MyBase.ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        ' Only the words label sets the inner height; the number label's height is not considered.
        MyBase.InnerHeight = m_labels("expanded").Height
    End Sub
    ''' <summary>
    ''' Returns the width of whichever label is the answer.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        If ValueSet.SolutionIsNumber Then
            Return m_labels("number").Width
        Else
            Return m_labels("expanded").Width
        End If
    End Function
    Public Function AcquireNumberLabelWidth() As Integer
        Return m_labels("number").Width
    End Function
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        'set new left:
        MyBase.SetLocationLeft(left, columnWidth)

        'number label and line:
        Dim labelLeft As Integer = left + MyBase.ExerciseNumberingAreaWidth

        'number:
        m_labels("number").Left = labelLeft
        ' The words label starts 4 pixels after the shared NumberLabelWidth, not after the label's
        ' own width.
        labelLeft += Me.NumberLabelWidth + 4
        m_labels("expanded").Left = labelLeft

        'number line:
        m_lines("numberLine").X1 = m_labels("number").Left
        m_lines("numberLine").X2 = m_labels("number").Left + NumberLabelWidth

        'expanded lines:
        For Each line As XLine In m_expandedLines
            line.X1 = m_labels("expanded").Left
            ' The writing lines run from the start of the words to the right edge of the column.
            line.X2 = left + columnWidth
        Next
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        'Set top:
        MyBase.SetLocationTop(top)

        'Set top for each label:
        For Each label As XLabel In m_labels
            ' Every label shares the exercise's top.
            label.Top = Me.Top
        Next

        'number line:
        m_lines("numberLine").Y1 = m_labels("number").Top + m_labels("number").Height
        ' Both ends sit at the bottom of the number label, which makes the line horizontal under
        ' the figure.
        m_lines("numberLine").Y2 = m_labels("number").Top + m_labels("number").Height

        'expanded lines are spaced by the number label height:
        Dim expandedHeight As Integer = CInt(m_labels("number").Height * 0.95)
        Dim runningTop As Integer = top + expandedHeight
        For Each line As XLine In m_expandedLines
            line.Y1 = runningTop
            line.Y2 = runningTop
            runningTop += expandedHeight
        Next
    End Sub
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        If ValueSet.SolutionIsNumber Then
            m_labels("number").Color = keyColor
        Else
            m_labels("expanded").Color = keyColor
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the dialog ends with OK and non-empty text; in that case the number
    ''' is stored and the solution recalculated. Cancel or empty text leaves ValueSet unchanged.
    ''' </summary>
    Public Overrides Function Edit() As Boolean

        'Load dialog form:
        Using moneyEditor As New MoneyInWordsEditor()
        moneyEditor.GroupBox1.Text = ExerciseNumber.Text
        moneyEditor.TextBox1.Text = ValueSet.Number

        Dim rv As DialogResult = moneyEditor.ShowDialog
        If rv = DialogResult.OK Then
            If Not moneyEditor.TextBox1.Text = String.Empty Then
                ValueSet.Number = moneyEditor.TextBox1.Text
                ValueSet.CalculateSolution()
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
        End Using
    End Function
    ''' <summary>
    ''' The returned text is the answer half, chosen the same way as the hidden label in Draw.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        If ValueSet.SolutionIsNumber Then Return ValueSet.Standard
        Return ValueSet.Words
    End Function
    ''' <summary>
    ''' Both the number line and the writing lines take the same options, which replace the colours
    ''' set by RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As ZallaLor.MathResourceStudio6.Properties.Common.AnswerLineProperties)
        For Each line As XLine In m_lines
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
        For Each line As XLine In m_expandedLines
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub
    ''' <summary>
    ''' Every label and line shifts by the same amount, so their positions relative to each other
    ''' are kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        'Base object:
        MyBase.AdjustLocationLeft(leftAdjustment)

        'Labels:
        For Each label As XLabel In m_labels
            label.Left += leftAdjustment
        Next

        'Lines:
        For Each line As XLine In m_lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
        For Each line As XLine In m_expandedLines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        'Labels:
        For Each label As XLabel In m_labels
            label.Top += topAdjustment
        Next

        'Lines:
        For Each line As XLine In m_lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
        For Each line As XLine In m_expandedLines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub
    ''' <summary>
    ''' MemberwiseClone copies only references, so ValueSet, the label and line collections and the
    ''' exercise number are each replaced with clones; without that, changes to the copy would also
    ''' change the original.
    ''' </summary>
    Public Overrides Function Clone() As Object

        'create new object:
        Dim new_MoneyInWordsExercise As MoneyInWordsExercise = CType(MemberwiseClone(), MoneyInWordsExercise)

        'copy valueSet:
        new_MoneyInWordsExercise.ValueSet = CType(Me.ValueSet.Clone(), MoneyInWordsValueSet)

        'copy xLabels, lines and numberingLabel:
        new_MoneyInWordsExercise.m_labels = CType(m_labels.Clone, XLabelCollection)
        new_MoneyInWordsExercise.m_lines = CType(m_lines.Clone, XLineCollection)
        new_MoneyInWordsExercise.m_expandedLines = CType(m_expandedLines.Clone, XLineCollection)
        new_MoneyInWordsExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), XLabel)

        'return:
        Return new_MoneyInWordsExercise
    End Function
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        'exercise number:
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        'labels:
        Dim labelTypeToSuppress As String = String.Empty
        ' The answer label is drawn only when drawKey is set, while the other label is always
        ' drawn.
        If ValueSet.SolutionIsNumber Then
            labelTypeToSuppress = "number"
        Else
            labelTypeToSuppress = "expanded"
        End If

        For Each label As XLabel In m_labels
            If label.Key = labelTypeToSuppress Then
                If drawKey Then label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        'lines:
        For Each line As XLine In m_lines
            ' The number line also needs Active, which RefreshStructureFormat sets only when the
            ' number is the answer; the writing lines need only Visible, since they exist only
            ' when the words are the answer.
            If line.Visible And line.Active Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
        For Each line As XLine In m_expandedLines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
