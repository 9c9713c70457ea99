' Lays out an ordering-numbers exercise as two columns and a set of answer lines: a right-aligned
' column of the given numbers, a column of the same numbers in order that serves as the answer
' key, and an answer line on each key row. Both columns live in one label collection, told apart
' by the keys "unordered" and "ordered", and the answer lines are indexed in step with the ordered
' labels. The calls must run in order: CreateStructure builds empty labels and lines,
' RefreshStructureFormat gives them text and size, CalculateDimensions finds the column widths,
' and then SetLocationLeft and SetLocationTop place everything using those widths. Edit rewrites
' the numbers and rebuilds the structure, so formatting and layout must run again afterwards.
Imports System.Xml

Public Class OrderingNumbersExercise
    Inherits Items.Exercise


    ''' <summary>
    ''' Widest label in each column, set by CalculateInnerWidth and read by SetLocationLeft, so
    ''' widths must be calculated before left positions are set.
    ''' </summary>
    Private m_unorderedColumnWidth As Integer
    Private m_orderedColumnWidth As Integer

#Region "Fields"

    ''' <summary>
    ''' Methods walk this collection in insertion order and count only labels with a given key, so
    ''' the nth "unordered" label pairs with Numbers(n) and the nth "ordered" label with
    ''' OrderedNumbers(n).
    ''' </summary>
    Private m_labels As New Components.XLabelCollection
    Private m_valueSet As New OrderingNumbersValueSet
    Private m_answerLines As New Components.XLineCollection

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The value set is kept by reference, so Edit changes the same object the caller passed in.
    ''' </summary>
    Public Sub New(ByVal valueSet As OrderingNumbersValueSet)
        m_valueSet = valueSet
    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub CreateStructure()
        Dim label As Components.XLabel
        Dim line As Components.XLine

        'unordered numbers
        m_labels.Clear()
        ' Labels start without text; RefreshStructureFormat later fills and measures them.
        For index As Integer = 0 To m_valueSet.Numbers.Count - 1
            label = New Components.XLabel
            label.Alignment = StringAlignment.Far
            m_labels.Add(label, "unordered")
        Next


        'ordered numbers
        For index As Integer = 0 To m_valueSet.OrderedNumbers.Count - 1
            label = New Components.XLabel
            label.Alignment = StringAlignment.Far
            m_labels.Add(label, "ordered")
        Next

        'answer lines
        m_answerLines.Clear()
        ' One answer line per ordered number, matching the ordered labels by index.
        For index As Integer = 0 To m_valueSet.OrderedNumbers.Count - 1
            line = New Components.XLine
            m_answerLines.Add(line, "answerLine")
        Next
    End Sub

#Region "Format"

    Public Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, _
                                      ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)
        Dim index As Integer
        ' index counts only unordered labels, so it stays a valid position in Numbers even though
        ' the ordered labels share the collection. Mixed grouping shows each number in
        ' current-culture form as it is; other groupings pass DecimalPlaces to FormatNumber.
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                If m_valueSet.Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
                    label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(m_valueSet.Numbers(index))
                Else
                    label.Text = MyMath.Utilities.FormatNumber(m_valueSet.Numbers(index), m_valueSet.DecimalPlaces, True)
                End If
                label.Font = font
                label.Color = color
                label.CalculateDimensions()

                index += 1
            End If
        Next

        ' Restart at 0 because OrderedNumbers is indexed separately from Numbers.
        index = 0
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                If m_valueSet.Grouping = OrderingNumbersGroupingEnumeration.Mixed Then
                    label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(m_valueSet.OrderedNumbers(index))
                Else
                    label.Text = MyMath.Utilities.FormatNumber(m_valueSet.OrderedNumbers(index), m_valueSet.DecimalPlaces, True)
                End If
                label.Font = font
                ' Ordered labels take keyColor since they are the answer key.
                label.Color = keyColor
                label.CalculateDimensions()

                index += 1
            End If
        Next
    End Sub

#End Region

#Region "Dimensions"

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    Private Sub CalculateInnerWidth()
        Dim columnWidth As Integer
        Dim columnWidth2 As Integer

        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                If label.Width > columnWidth Then
                    columnWidth = label.Width
                End If
            End If
        Next

        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                If label.Width > columnWidth2 Then
                    columnWidth2 = label.Width
                End If

            End If
        Next
        m_unorderedColumnWidth = columnWidth
        m_orderedColumnWidth = columnWidth2
        ' The 4 is the pixel gap between the columns; with widest labels of 40 and 50, InnerWidth
        ' is 94, and OuterWidth adds the numbering area to that.
        InnerWidth = columnWidth + 4 + columnWidth2
        OuterWidth = columnWidth + 4 + columnWidth2 + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        Dim index As Integer
        Dim totalHeight As Integer

        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                totalHeight += m_labels(index).Height
            End If
        Next

        Me.InnerHeight = totalHeight
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function

#Region "Set Location"

    Public Overloads Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim index As Integer

        'set location of labels
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                ' Right-aligns each given number at the right edge of its column, found by
                ' stepping back over the ordered column and the 4-pixel gap; with left 100,
                ' numbering area 20, InnerWidth 94, ordered width 50 and label width 30, Left is
                ' 100 + 20 + 94 - 50 - 4 - 30 = 130, so the label ends at 160.
                label.Left = (left + ExerciseNumberingAreaWidth + Me.InnerWidth) - m_orderedColumnWidth - 4 - label.Width
            End If

            If label.Key = "ordered" Then
                ' Key labels end at the right edge of the inner area.
                label.Left = (left + ExerciseNumberingAreaWidth + Me.InnerWidth) - label.Width

                'set location of answer lines
                m_answerLines(index).X1 = left + ExerciseNumberingAreaWidth + m_unorderedColumnWidth + 4
                m_answerLines(index).X2 = left + columnWidth

                index += 1
            End If
        Next
    End Sub

    Public Overloads Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        ' labelTop runs down the column in pixels, from the exercise top.
        Dim labelTop As Integer = top
        Dim answerLineIndex As Integer
        ' Each column stacks from the same top, so rows of the two columns line up only when their
        ' label heights match.
        For Each label As Components.XLabel In m_labels
            If label.Key = "unordered" Then
                label.Top = labelTop
                labelTop += label.Height
            End If
        Next

        labelTop = top
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                label.Top = labelTop
                labelTop += label.Height

                ' labelTop is now the label's bottom, and the line sits 15% of the label height
                ' above it: a label at 100 with height 20 gets a line at CInt(120 - 3) = 117.
                m_answerLines(answerLineIndex).Y1 = CInt(labelTop - label.Height * 0.15)
                m_answerLines(answerLineIndex).Y2 = CInt(labelTop - label.Height * 0.15)
                answerLineIndex += 1
            End If
        Next

    End Sub

#End Region

#End Region

#Region "Format"
    ''' <summary>
    ''' Only the ordered labels are the key, so only they take the new key color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                label.KeyColor = keyColor
            End If
        Next
    End Sub

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        For Each line As Components.XLine In m_answerLines
            line.Visible = answerLineOptions.MyAnswerLineVisibility
            line.Color = answerLineOptions.MyAnswerLineColor
            line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            line.Width = answerLineOptions.MyAnswerLineWidth
        Next
    End Sub

#End Region

#Region "Edit"
    ''' <summary>
    ''' Loads the current numbers into the editor's text boxes. On OK it clears Numbers and refills
    ''' it from the non-empty boxes, so the count can change, then recomputes the solution and
    ''' rebuilds. Returns whether the user accepted, and leaves the value set untouched on any other
    ''' result.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editDialog As New OrderingNumbersEditor
        Dim number As Decimal
        Dim result As DialogResult

        editDialog.GroupBox1.Text = Me.ExerciseNumber.Text

        For index As Integer = 0 To m_valueSet.Numbers.Count - 1
            editDialog.TextBoxArray(index).Text = CStr(m_valueSet.Numbers(index))
            editDialog.TextBoxArray(index).Enabled = True
        Next
        result = editDialog.ShowDialog()

        If result = Windows.Forms.DialogResult.OK Then
            m_valueSet.Numbers.Clear()

            For index As Integer = 0 To editDialog.TextBoxArray.Length - 1
                If editDialog.TextBoxArray(index).Text <> String.Empty Then
                    ' CType converts with the current culture and throws on text that is not a
                    ' number.
                    number = CType(editDialog.TextBoxArray(index).Text, Decimal)
                    m_valueSet.Numbers.Add(number)
                    ' Matched grouping shows every number to DecimalPlaces, so they grow to the places
                    ' of a typed number instead of rounding it.
                    m_valueSet.DecimalPlaces = Math.Max(m_valueSet.DecimalPlaces, MyMath.Utilities.GetNumberOfDecimalPlaces(number))
                End If

            Next
            ' Must run before CreateStructure, which sizes the ordered column and answer lines
            ' from OrderedNumbers.
            m_valueSet.CalculateSolution()
            ' The labels and answer lines are rebuilt for the new count of numbers.
            CreateStructure()

            Return True
        Else
            Return False
        End If
        End Using

    End Function

#End Region

#Region "Solution"

    Public Overloads Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function

#End Region

#Region "Modify Location"

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        ' Labels and answer-line ends move by the same amount, keeping the layout intact.
        For Each label As Components.XLabel In m_labels
            label.Left += leftAdjustment
        Next

        For Each line As Components.XLine In m_answerLines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As Components.XLabel In m_labels
            label.Top += topAdjustment
        Next

        For Each line As Components.XLine In m_answerLines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub

#End Region

#Region "Clone"
    ''' <summary>
    ''' Replaces the references MemberwiseClone shares with clones of the value set, the label and
    ''' line collections and the exercise number, so the copy can be edited and laid out apart from
    ''' this one.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim value As OrderingNumbersExercise = CType(Me.MemberwiseClone, OrderingNumbersExercise)
        value.m_valueSet = CType(m_valueSet.Clone, OrderingNumbersValueSet)
        value.m_labels = CType(m_labels.Clone, Components.XLabelCollection)
        value.m_answerLines = CType(m_answerLines.Clone, Components.XLineCollection)
        value.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)

        Return value
    End Function
#End Region

#Region "Draw"

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' Key labels are drawn only when drawKey is set, so a student sheet shows the given
        ' numbers with empty answer lines.
        For Each label As Components.XLabel In m_labels
            If label.Key = "ordered" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else : label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        For Each line As Components.XLine In m_answerLines
            line.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next
    End Sub

#End Region

#Region "XML"
    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
#End Region


#End Region

End Class
