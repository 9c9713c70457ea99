' Lays out and draws one exercise that pairs a number with its expanded notation, and colours
' whichever of the two is the answer key. CreateStructure builds the "number" and "expanded"
' labels and the "numberLine" underline, and every other member looks these up by key, so it must
' run first. RefreshStructureFormat then fills the labels from ValueSet and sets fonts and
' colours. CalculateDimensions sizes the exercise, and CreateExpandedLines adds answer lines when
' the key is the expanded form. SetLocationLeft and SetLocationTop place everything before Draw
' renders it. Edit changes ValueSet through the editor dialog.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties

Public Class ExpandedNotationExercise
    Inherits Exercise

    Private m_labels As XLabelCollection
    Private m_lines As XLineCollection
    ''' <summary>
    ''' CreateStructure does not clear this collection; only CreateExpandedLines clears and refills
    ''' it.
    ''' </summary>
    Private m_expandedLines As XLineCollection ' this stores the expanded notation answer lines

    Public Sub New(ByVal valueSet As ExpandedNotationValueSet)
        m_labels = New XLabelCollection
        m_lines = New XLineCollection
        m_expandedLines = New XLineCollection
        Me.ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' The constructor replaces this default instance with the value set it is given.
    ''' </summary>
    Friend Property ValueSet As ExpandedNotationValueSet = New ExpandedNotationValueSet

    Public Overrides Sub CreateStructure()

        m_labels.Clear()
        m_lines.Clear()

        Dim label As XLabel
        Dim line As XLine

        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "number")

        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "expanded")

        line = New XLine
        m_lines.Add(line, "numberLine")

    End Sub

    ''' <summary>
    ''' Nothing in this class assigns this value. SetLocationLeft uses it instead of the number
    ''' label's own width to place the expanded label and to size the underline.
    ''' </summary>
    Public Property NumberLabelWidth As Integer

    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As Color, ByVal keyColor As Color)

        ' A missing font falls back to a 12-point sans-serif font.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color
        ' Set values for labels

        m_labels.Item("number").Text = ValueSet.NumberSolution
        m_labels.Item("expanded").Text = ValueSet.ExpandedSolution

        ' Recalculate dimensions of labels 
        For Each mem As XLabel In m_labels
            mem.Font = font
            mem.CalculateDimensions()
            mem.Color = color
        Next

        ' SET KEY
        If ValueSet.SolutionIsNumber Then
            m_labels.Item("number").Color = keyColor
            m_lines.Item("numberLine").Active = True
        Else
            m_labels.Item("expanded").Color = keyColor
            m_lines.Item("numberLine").Active = False
        End If

        For Each mem As XLine In m_lines
            mem.Color = color
        Next

    End Sub

    Public Overrides Sub CalculateDimensions()

        CalculateInnerWidthHorizontal()

        CalculateInnerHeightHorizontal()

    End Sub

    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)

        ' The expanded label takes the column width minus the numbering area, and its height is
        ' recalculated for that width before the totals are rebuilt.
        m_labels.Item("expanded").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels.Item("expanded").CalculateHeight()

        CalculateInnerWidthHorizontal()

        CalculateInnerHeightHorizontal()

    End Sub

    Public Sub CreateExpandedLines()
        Dim line As XLine

        m_expandedLines.Clear()
        If Not ValueSet.SolutionIsNumber Then
            ' The line count comes from the expanded label's height divided by the number label's
            ' height plus one. For example, heights 65 and 20 give dist 21 and n = 3, and because
            ' the loop runs from 0 to n this makes 4 lines. When the number is the key, the
            ' collection stays empty.
            Dim dist As Integer = m_labels.Item("number").Height + 1
            Dim n As Integer = (m_labels.Item("expanded").Height) \ dist
            For i As Integer = 0 To n
                line = New XLine
                line.Color = Me.Color
                m_expandedLines.Add(line)
            Next
        End If
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer

        width += m_labels.Item("number").Width
        ' This 4-pixel gap matches the gap SetLocationLeft leaves between the two labels.
        width += 4
        width += m_labels.Item("expanded").Width

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        ' Only the expanded label's height counts toward the exercise height.
        InnerHeight = m_labels.Item("expanded").Height

    End Sub

    ''' <summary>
    ''' Returns the width of whichever label is the key, using the same test as
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        If ValueSet.SolutionIsNumber Then
            Return m_labels.Item("number").Width
        Else
            Return m_labels.Item("expanded").Width
        End If
    End Function

    Public Function AcquireNumberLabelWidth() As Integer
        Return m_labels.Item("number").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        MyBase.SetLocationLeft(left, columnWidth)

        ' Both labels start to the right of the exercise numbering area.
        Dim minLeftForAllMembers As Integer = left + ExerciseNumberingAreaWidth
        Dim leftForNextMember As Integer = minLeftForAllMembers

        m_labels.Item("number").Left = leftForNextMember
        leftForNextMember += (NumberLabelWidth + 4)
        m_labels.Item("expanded").Left = leftForNextMember

        m_lines.Item("numberLine").X1 = m_labels.Item("number").Left
        m_lines.Item("numberLine").X2 = m_labels.Item("number").Left + NumberLabelWidth

        For Each mem As XLine In m_expandedLines
            mem.X1 = m_labels.Item("expanded").Left
            ' Expanded answer lines run from the expanded label's left edge to the right edge of
            ' the column.
            mem.X2 = left + columnWidth
        Next

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)

        For Each mem As XLabel In m_labels
            mem.Top = Me.Top
        Next

        ' The underline sits on the bottom edge of the number label.
        m_lines.Item("numberLine").Y1 = m_labels.Item("number").Top + m_labels.Item("number").Height
        m_lines.Item("numberLine").Y2 = m_labels.Item("number").Top + m_labels.Item("number").Height
        ' Lines are spaced at 95% of the number label's height, and the first line is one step
        ' below top. For example, a height of 20 gives dist 19 and lines at top+19, top+38 and so
        ' on. This spacing differs from the height+1 used to count the lines in
        ' CreateExpandedLines.
        Dim dist As Integer = CInt(m_labels.Item("number").Height * 0.95)
        Dim nextTop As Integer = top + dist
        For Each mem As XLine In m_expandedLines
            mem.Y1 = nextTop
            mem.Y2 = nextTop
            nextTop += dist
        Next
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        ' Only the key label is recoloured; the other label and the lines keep their colours.
        If ValueSet.SolutionIsNumber Then
            m_labels.Item("number").Color = keyColor
        Else
            m_labels.Item("expanded").Color = keyColor
        End If
    End Sub


    Public Overrides Function Edit() As Boolean

        ' Using disposes the dialog on every path, including the early Return True.
        Using editor As New ExpandedNotationEditor()

        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = CStr(ValueSet.Number)

        Dim result As DialogResult = editor.ShowDialog()

        If result = DialogResult.OK Then
            ' When OK is chosen, the editor's FormClosing check has already rejected text that
            ' Decimal.TryParse cannot read, negative values and more than three decimal places,
            ' before CDec runs here. Empty text leaves the value unchanged and returns False.
            If editor.TextBox1.Text <> String.Empty Then
                Me.ValueSet.Number = CDec(editor.TextBox1.Text)
                ' Recomputes the solution strings for the new number. The labels keep their old
                ' text until RefreshStructureFormat runs again.
                ValueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using

        Return False

    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Solution
    End Function

    ''' <summary>
    ''' Both the underline and the expanded answer lines take the same style. The underline still
    ''' needs Active set before Draw will show it.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
        For Each mem As XLine In m_lines
            mem.Visible = answerLineOptions.MyAnswerLineVisibility
            mem.Color = answerLineOptions.MyAnswerLineColor
            mem.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            mem.Width = answerLineOptions.MyAnswerLineWidth
        Next
        For Each mem As XLine In m_expandedLines
            mem.Visible = answerLineOptions.MyAnswerLineVisibility
            mem.Color = answerLineOptions.MyAnswerLineColor
            mem.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            mem.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)

        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each mem As XLabel In m_labels
            mem.Left += leftAdjustment
        Next
        For Each mem As XLine In m_lines
            mem.X1 += leftAdjustment
            mem.X2 += leftAdjustment
        Next
        For Each mem As XLine In m_expandedLines
            mem.X1 += leftAdjustment
            mem.X2 += leftAdjustment
        Next

    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)

        MyBase.AdjustLocationTop(topAdjustment)

        For Each mem As XLabel In m_labels
            mem.Top += topAdjustment
        Next
        For Each mem As XLine In m_lines
            mem.Y1 += topAdjustment
            mem.Y2 += topAdjustment
        Next
        For Each mem As XLine In m_expandedLines
            mem.Y1 += topAdjustment
            mem.Y2 += topAdjustment
        Next

    End Sub

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies only references. ValueSet, each collection and ExerciseNumber are
        ' therefore replaced with their own Clone results, so the copy does not hold the
        ' original's objects.
        Dim clonedExercise As ExpandedNotationExercise = CType(Me.MemberwiseClone, ExpandedNotationExercise)
        clonedExercise.ValueSet = CType(Me.ValueSet.Clone, ExpandedNotationValueSet)
        clonedExercise.m_labels = CType(Me.m_labels.Clone, XLabelCollection)
        clonedExercise.m_lines = CType(Me.m_lines.Clone, XLineCollection)
        clonedExercise.m_expandedLines = CType(Me.m_expandedLines.Clone, XLineCollection)
        clonedExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return clonedExercise

    End Function

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
            ByVal offsetLeft As Integer, _
            ByVal offsetTop As Integer, _
            ByVal zoom As Single, _
            ByVal myStringFormat As System.Drawing.StringFormat, _
            ByVal drawKey As Boolean, _
            ByVal toPrinter As Boolean _
        )

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' The chosen name is the collection key of the answer label, so only that label is hidden
        ' when drawKey is False.
        Dim keyLabel As String = String.Empty
        If ValueSet.SolutionIsNumber Then
            keyLabel = "number"
        Else
            keyLabel = "expanded"
        End If

        For Each mem As XLabel In m_labels
            ' only draw the key if the user wants to see the key
            If mem.Key = keyLabel Then
                If drawKey Then
                    mem.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                mem.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next


        For Each mem As XLine In m_lines
            ' The underline needs both Visible and Active. The expanded answer lines need only
            ' Visible, because they exist only when the expanded form is the key.
            If mem.Visible And mem.Active Then mem.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        For Each mem As XLine In m_expandedLines
            If mem.Visible Then mem.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
