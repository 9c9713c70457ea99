' Lays out a greatest-common-factor exercise as one row of three columns: the two values
' right-aligned on the left, their factor texts stacked beside them, and the solution on the right
' with an answer line beneath it. CreateStructure builds the five keyed labels and the solution
' line, and RefreshStructureFormat fills them from the value set and records the widest value,
' factor and solution widths. CalculateDimensions or ReCalculateDimensions turn those widths into
' the inner and outer sizes, and SetLocationLeft and SetLocationTop then place every element.
' CreateExpandedLines adds one line per text row under each factor label, so it must run before
' the location and answer-line calls if those lines are to be placed and styled.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Common


Namespace Numeration
Public Class GreatestCommonFactorExercise
    Inherits Exercise

    ''' <summary>
    ''' Holds the five labels keyed "value1", "value2", "factors1", "factors2" and "solution"; every
    ''' lookup by key below assumes CreateStructure has already filled it.
    ''' </summary>
    Private m_labels As New XLabelCollection
    ''' <summary>
    ''' Holds only the "solution" answer line.
    ''' </summary>
    Private m_lines As New XLineCollection
    ''' <summary>
    ''' Rule lines under the factors1 text rows, filled by CreateExpandedLines; until then it is
    ''' empty and every loop over it does nothing.
    ''' </summary>
    Private m_expandedLines1 As New XLineCollection
    ''' <summary>
    ''' Rule lines under the factors2 text rows, built the same way as the factors1 set.
    ''' </summary>
    Private m_expandedLines2 As New XLineCollection

#Region " Value Set "
    'the valueset in the exercise structure...
    Private m_valueSet As New GreatestCommonFactorValueSet

    ''' <summary>
    ''' Replaces the default value set made by the field initializer with the one passed in.
    ''' </summary>
    Public Sub New(ByVal valueSet As GreatestCommonFactorValueSet)
        m_valueSet = valueSet
    End Sub

#End Region

    Private _maxValuesWidth As Integer
    ''' <summary>
    ''' Wider of the two value labels, set by RefreshStructureFormat; SetLocationLeft uses it as the
    ''' shared right edge of the values column.
    ''' </summary>
    Public Property MaxValuesWidth() As Integer
        Get
            Return _maxValuesWidth
        End Get
        Set(ByVal value As Integer)
            _maxValuesWidth = value
        End Set
    End Property

    Private _maxFactorsWidth As Integer
    ''' <summary>
    ''' Wider of the two factor labels; it sets the factors column width and the length of the
    ''' expanded lines.
    ''' </summary>
    Public Property MaxFactorsWidth() As Integer
        Get
            Return _maxFactorsWidth
        End Get
        Set(ByVal value As Integer)
            _maxFactorsWidth = value
        End Set
    End Property

    Private _maxSolutionWidth As Integer
    ''' <summary>
    ''' Width of the solution label, which also sets the length of the answer line.
    ''' </summary>
    Public Property MaxSolutionWidth() As Integer
        Get
            Return _maxSolutionWidth
        End Get
        Set(ByVal value As Integer)
            _maxSolutionWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Clears and rebuilds the labels and the answer line; the expanded line sets are not cleared
    ''' here.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_labels.Clear()
        m_lines.Clear()

        'create values
        Dim label As New XLabel
        ' Far alignment right-aligns the numbers, matching SetLocationLeft, which places each
        ' value by its right edge.
        label.Alignment = StringAlignment.Far
        m_labels.Add(label, "value1")
        label = New XLabel
        label.Alignment = StringAlignment.Far
        m_labels.Add(label, "value2")

        'create factors
        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "factors1")
        label = New XLabel
        label.Alignment = StringAlignment.Near
        m_labels.Add(label, "factors2")

        'create solution
        label = New XLabel
        label.Alignment = StringAlignment.Far
        m_labels.Add(label, "solution")

        'create solution line
        Dim line As New XLine
        ' The single answer line, later placed under the solution label.
        m_lines.Add(line, "solution")
    End Sub


    ''' <summary>
    ''' Sets each label's text, font and color, measures it with the new font, then records the
    ''' column widths; this must run before CalculateDimensions, which reads those widths.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        'apply the font and color to each label
        For Each label As XLabel In m_labels
            Select Case label.Key
                Case "value1"
                    label.Text = Utilities.NumberToCurrentCultureFormat(m_valueSet.Value1)
                    label.Font = font
                    label.Color = color
                Case "value2"
                    label.Text = Utilities.NumberToCurrentCultureFormat(m_valueSet.Value2)
                    label.Font = font
                    label.Color = color
                Case "factors1"
                    label.Text = m_valueSet.Factors1
                    label.Font = font
                    ' Factors and solution are answer-key content, so they take keyColor and are
                    ' drawn only when Draw is asked for the key.
                    label.Color = keyColor
                Case "factors2"
                    label.Text = m_valueSet.Factors2
                    label.Font = font
                    label.Color = keyColor
                Case "solution"
                    label.Text = m_valueSet.Solution
                    label.Font = font
                    label.Color = keyColor
                Case Else
            End Select
            'this sets the height correctly, using the new font size
            label.CalculateDimensions()
        Next

        'apply the color to the solution line
        For Each line As XLine In m_lines
            line.Color = color
        Next

        ' The values column must fit the wider number; on a tie value2's equal width is taken.
        If m_labels("value1").Width > m_labels("value2").Width Then
            _maxValuesWidth = m_labels("value1").Width
        Else
            _maxValuesWidth = m_labels("value2").Width
        End If
        If m_labels("factors1").Width > m_labels("factors2").Width Then
            _maxFactorsWidth = m_labels("factors1").Width
        Else
            _maxFactorsWidth = m_labels("factors2").Width
        End If
        _maxSolutionWidth = m_labels("solution").Width
    End Sub

    ''' <summary>
    ''' Relies on the widths recorded by RefreshStructureFormat or ReCalculateDimensions.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        'The height and width can't be set here, because the rest of the 
        'solution needs to be taken into account.
        'Any calculation has to be done after the solution has been written.

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Forces both factor labels to the new width less the numbering area and recomputes their
    ''' heights so the text wraps; for newWidth 400 and a numbering width of 30 both become 370.
    ''' </summary>
    Public Overrides Sub ReCalculateDimensions(ByVal newWidth As Integer)
        'recalculate the factors heights, and max factor width
        m_labels("factors1").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("factors1").CalculateHeight()
        m_labels("factors2").Width = newWidth - ExerciseNumberingAreaWidth
        m_labels("factors2").CalculateHeight()
        ' Both widths were just set equal, so either branch yields newWidth minus the numbering
        ' area.
        If m_labels("factors1").Width > m_labels("factors2").Width Then
            _maxFactorsWidth = m_labels("factors1").Width
        Else
            _maxFactorsWidth = m_labels("factors2").Width
        End If

        'then perform the normal calculations
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' For value, factor and solution widths of 30, 120 and 20 the inner width is 4+30+15+120+15+20
    ''' = 204, and the outer width adds the numbering area.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        'calculate the widths contribution
        'width is [4 + MaxValueWidth + 15 + MaxFactorWidth + 15 + MaxSolutionWidth]
        Dim w As Integer = (4 + _maxValuesWidth + 15 + _maxFactorsWidth + 15 + _maxSolutionWidth)

        'calculate inner width
        InnerWidth = w

        'calculate outer width
        OuterWidth = w + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' The factor labels are stacked, so their heights add to give the row height.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        'the height is the sum of both factor label heights
        Dim h As Integer = m_labels("factors1").Height + m_labels("factors2").Height

        'calculate inner height
        InnerHeight = h
    End Sub

    ''' <summary>
    ''' The answer width is the measured solution label width.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return m_labels("solution").Width
    End Function

    ''' <summary>
    ''' Counts text rows as the factor label height integer-divided by the solution height plus 1,
    ''' and the loop from 0 to that count makes count+1 lines; a height of 50 with a solution height
    ''' of 16 gives 50\17 = 2, so three lines.
    ''' </summary>
    Public Sub CreateExpandedLines()
        'clear arrays
        m_expandedLines1.Clear()
        m_expandedLines2.Clear()

        'get number of factor lines
        Dim lineHeight As Integer = m_labels("solution").Height + 1
        Dim ln1Count As Integer = m_labels("factors1").Height \ lineHeight
        'add factor 1 lines
        Dim line As XLine
        For i As Integer = 0 To ln1Count
            line = New XLine
            ' Lines start in the plain value color; SetAnswerLineOptions later overwrites it.
            line.Color = m_labels("value1").Color
            m_expandedLines1.Add(line)
        Next

        'add factor 2 lines
        Dim ln2Count As Integer = m_labels("factors2").Height \ lineHeight
        For i As Integer = 0 To ln2Count
            line = New XLine
            line.Color = m_labels("value1").Color
            m_expandedLines2.Add(line)
        Next
    End Sub

    ''' <summary>
    ''' l is first the right edge of the values column, so subtracting each value's width
    ''' right-aligns both numbers.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        'calculate values left
        Dim l As Integer = left + ExerciseNumberingAreaWidth + 4 + _maxValuesWidth
        m_labels("value1").Left = l - m_labels("value1").Width
        m_labels("value2").Left = l - m_labels("value2").Width
        'calculate factors left
        l = l + 15
        m_labels("factors1").Left = l
        m_labels("factors2").Left = l
        'calculate solution left
        l = l + _maxFactorsWidth + 15
        m_labels("solution").Left = l

        'set the solution line dimensions
        m_lines("solution").X1 = m_labels("solution").Left
        ' The answer line runs from the solution's left edge across the widest solution width.
        m_lines("solution").X2 = m_labels("solution").Left + _maxSolutionWidth

        'set the left margin for the factors lines (expanded lines)
        For Each line As XLine In m_expandedLines1
            line.X1 = m_labels("factors1").Left
            line.X2 = m_labels("factors1").Left + _maxFactorsWidth
        Next
        For Each line As XLine In m_expandedLines2
            line.X1 = m_labels("factors2").Left
            line.X2 = m_labels("factors2").Left + _maxFactorsWidth
        Next
    End Sub

    ''' <summary>
    ''' Places the values and factors in two rows, the second row starting below the factors1
    ''' height, with the solution on the first row.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        m_labels("value1").Top = top
        ' Puts value2 level with the factors2 text rather than directly under value1.
        m_labels("value2").Top = top + m_labels("factors1").Height

        m_labels("factors1").Top = top
        m_labels("factors2").Top = top + m_labels("factors1").Height

        m_labels("solution").Top = top

        'set the solution line top
        m_lines("solution").Y1 = m_labels("solution").Top + m_labels("solution").Height
        m_lines("solution").Y2 = m_labels("solution").Top + m_labels("solution").Height

        'set the top of the expanded lines
        'first calculate the vertical increment
        Dim textHeight As Integer = CInt(m_labels("solution").Height * 0.95)
        Dim incr As Integer = top + textHeight
        For Each line As XLine In m_expandedLines1
            line.Y1 = incr
            line.Y2 = incr
            incr = incr + textHeight
        Next
        ' The factors2 lines carry on from where the factors1 lines ended instead of restarting at
        ' the factors2 label top.
        For Each line As XLine In m_expandedLines2
            line.Y1 = incr
            line.Y2 = incr
            incr = incr + textHeight
        Next
    End Sub

    ''' <summary>
    ''' Only the answer-key labels change color; the lines keep their own colors.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_labels("solution").Color = keyColor
        m_labels("factors1").Color = keyColor
        m_labels("factors2").Color = keyColor
    End Sub

    ''' <summary>
    ''' Shows the two current values in a dialog; on OK each non-empty field replaces its value, an
    ''' empty field keeps the old one, and the solution is recalculated.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Dim editor As New TwoNumberEditor

        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = CStr(m_valueSet.Value1)
        editor.TextBox2.Text = CStr(m_valueSet.Value2)

        Dim result As DialogResult = editor.ShowDialog()

        If result = DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                m_valueSet.Value1 = CInt(editor.TextBox1.Text)
            End If
            If editor.TextBox2.Text <> String.Empty Then
                m_valueSet.Value2 = CInt(editor.TextBox2.Text)
            End If
            m_valueSet.CalculateSolution()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Gives the solution text held by the value set.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Return m_valueSet.Solution
    End Function

    ''' <summary>
    ''' Applies one answer-line style to the solution line and every expanded line; lines made by a
    ''' later CreateExpandedLines call keep the value color until this runs again.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        m_lines("solution").Visible = answerLineOptions.MyAnswerLineVisibility
        m_lines("solution").Color = answerLineOptions.MyAnswerLineColor
        m_lines("solution").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_lines("solution").Width = answerLineOptions.MyAnswerLineWidth

        'set properties for expanded lines
        For Each line As XLine In m_expandedLines1
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
        For Each line As XLine In m_expandedLines2
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

    ''' <summary>
    ''' Shifts every label and line by the same amount, so the relative layout is kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each element As XLabel In m_labels
            element.Left += leftAdjustment
        Next
        For Each element As XLine In m_lines
            element.X1 += leftAdjustment
            element.X2 += leftAdjustment
        Next
        For Each element As XLine In m_expandedLines1
            element.X1 += leftAdjustment
            element.X2 += leftAdjustment
        Next
        For Each element As XLine In m_expandedLines2
            element.X1 += leftAdjustment
            element.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Vertical counterpart of AdjustLocationLeft, moving every label and line end by the offset.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each element As XLabel In m_labels
            element.Top += topAdjustment
        Next
        For Each element As XLine In m_lines
            element.Y1 += topAdjustment
            element.Y2 += topAdjustment
        Next
        For Each element As XLine In m_expandedLines1
            element.Y1 += topAdjustment
            element.Y2 += topAdjustment
        Next
        For Each element As XLine In m_expandedLines2
            element.Y1 += topAdjustment
            element.Y2 += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies only references, so the value set, each collection and the numbering
    ''' label are replaced with their own Clone results; the integer widths are copied as they are.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedExercise As GreatestCommonFactorExercise = DirectCast(Me.MemberwiseClone(), GreatestCommonFactorExercise)

        'clone the list
        clonedExercise.m_valueSet = DirectCast(m_valueSet.Clone(), GreatestCommonFactorValueSet)

        'clone innerLists
        clonedExercise.m_labels = DirectCast(m_labels.Clone(), XLabelCollection)
        clonedExercise.m_lines = DirectCast(m_lines.Clone(), XLineCollection)
        clonedExercise.m_expandedLines1 = DirectCast(m_expandedLines1.Clone(), XLineCollection)
        clonedExercise.m_expandedLines2 = DirectCast(m_expandedLines2.Clone(), XLineCollection)

        'clone header label
        clonedExercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone(), XLabel)

        Return clonedExercise
    End Function

    ''' <summary>
    ''' Draws the numbering label and the values every time; factors and solution only when drawKey
    ''' is set.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each element As XLabel In m_labels
            Dim myKey As String = element.Key

            Select Case myKey
                Case "solution", "factors1", "factors2"
                    If drawKey Then
                        element.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Case Else
                    element.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End Select
        Next

        'draw the lines
        For Each element As XLine In m_lines
            ' Hidden lines are skipped, while visible ones are drawn whether or not the key is
            ' shown.
            If element.Visible = False Then Continue For
            element.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

        'draw the expanded lines
        For Each element As XLine In m_expandedLines1
            If element.Visible = False Then Continue For
            element.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
        For Each element As XLine In m_expandedLines2
            If element.Visible = False Then Continue For
            element.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class
End Namespace
