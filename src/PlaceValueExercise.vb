' Lays out a place-value exercise as one row: a label for each digit entry of the number, an
' equals sign, and an answer label with a line beneath it. CreateStructure builds the labels from
' the value set's digits. RefreshStructureFormat fills in their text, font and color.
' CalculateDimensions measures the row, and SetLocationLeft and SetLocationTop place the controls.
' Edit rebuilds the value set from user input and then recreates the structure, so the formatting,
' measuring and placing steps must run again after it.
Imports System.Xml
Imports System.Drawing.StringAlignment
Imports System.Drawing
Imports ZallaLor.MathResourceStudio6.Components

''' <summary>
''' Represents an exercise that requires the user to identify the place value of a digit within a decimal number.
''' </summary>
Public Class PlaceValueExercise
    Inherits GeneralExercise

    ''' <summary>
    ''' Holds the digits, the chosen digit and the solution; every layout and formatting step reads
    ''' from it.
    ''' </summary>
    Friend Property ValueSet As PlaceValueValueSet

    Sub New(ByVal valueSet As PlaceValueValueSet)
        MyBase.New()
        Me.ValueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()

        'this steps removes the existing controls by clearing the collections where the controls are stored.
        MyBase.Labels.Clear()
        MyBase.Lines.Clear()
        Dim label As XLabel
        Dim line As XLine

        Dim i As Integer
        ' Adds one right-aligned label per digit entry, in digit order; RefreshStructureFormat
        ' relies on this order to pair each label with its digit.
        For i = 0 To Me.ValueSet.DigitizedNumber.Digits.Count - 1
            label = New XLabel
            label.Alignment = Far
            MyBase.Labels.Add(label, "digit")
        Next

        label = New XLabel
        label.Alignment = Center
        MyBase.Labels.Add(label, "equals")

        label = New XLabel
        label.Alignment = Near
        MyBase.Labels.Add(label, "answer")

        line = New Components.XLine
        MyBase.Lines.Add(line, "answerLine")
    End Sub

    Public Overrides Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)

        ' j counts the digit labels seen so far, so the nth "digit" label takes Digits(n); this
        ' holds only while the labels enumerate in the order CreateStructure added them.
        Dim j As Integer
        For Each label In MyBase.Labels
            Select Case label.Key
                Case "digit"
                    label.Text = Me.ValueSet.DigitizedNumber.Digits(j).StringValue
                    label.Font = font
                    ' The chosen digit is underlined to show which place the answer names;
                    ' SetPlaceValue clears every other Selected flag.
                    If Me.ValueSet.DigitizedNumber.Digits(j).Selected = True Then
                        label.ChangeFontToUnderlineStyle()
                    End If
                    j += 1
                    label.CalculateDimensionsIncludingSpaces()
                    label.Color = color
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "answer"
                    label.Text = Me.ValueSet.Solution
                    label.Font = font
                    ' The answer alone uses the key color, which ApplyKeyColorChange can later
                    ' change without a full refresh.
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next

        For Each line In MyBase.Lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()

        Me.CalculateInnerWidthHorizontal()
        Me.CalculateInnerHeightHorizontal()

    End Sub

    ''' <summary>
    ''' The widths of the equals and answer labels come from CalculateDimensions in
    ''' RefreshStructureFormat, so formatting must run before this.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()

        Dim w As Integer = 0
        Dim l As XLabel

        For Each l In MyBase.Labels
            If l.Key = "digit" Then
                ' CChar takes the label's first character; a blank entry has no visible width, so
                ' it is sized as a comma plus one pixel.
                If Char.IsWhiteSpace(CChar(l.Text)) Then
                    l.Width = Utilities.GetStringWidthExact(",", l.Font) + 1
                Else
                    l.Width = Utilities.GetStringWidthExact(l.Text, l.Font)
                End If
                ' Digits sit flush with no gap. Example: three digits 7 px wide, equals 10 and
                ' answer 40 give 21 + (10 + 2) + (40 + 2) = 75.
                w += l.Width
            Else
                w += l.Width
                w += 2 'allow for two pixel space between controls
            End If
        Next

        MyBase.InnerWidth = w
        MyBase.OuterWidth = w + MyBase.ExerciseNumberingAreaWidth

    End Sub

    Private Sub CalculateInnerHeightHorizontal()

        Dim h As Integer = 0
        ' Row height follows the answer label alone.
        h = MyBase.Labels("answer").Height

        MyBase.InnerHeight = h

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim l As XLabel
        Dim x As Integer = left + MyBase.ExerciseNumberingAreaWidth + 6 '+6 adds subtle space between exercise number and exercise content

        For Each l In Labels
            If l.Key = "digit" Then
                l.Left = x
                x += l.Width
            End If
        Next

        x += 2 'allow some space before operator

        For Each l In Labels
            If l.Key <> "digit" Then
                l.Left = x
                x += l.Width + 2 'allow for two pixel space between controls
            End If
        Next

        ' The answer line runs from the answer label's left edge to the right edge of the column.
        Me.Lines("answerLine").X1 = Labels("answer").Left
        Me.Lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        Dim l As XLabel

        For Each l In Labels
            ' Every label shares the exercise's top, which the base call has just set.
            l.Top = Me.Top
        Next

        ' The line lies flat along the answer label's bottom edge.
        Me.Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Me.Lines("answerLine").Y2 = Me.Lines("answerLine").Y1
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        Labels("answer").Color = keyColor

    End Sub

    Public Overrides Function Edit() As Boolean
        Using e As New PlaceValueEditor

        e.GroupBox1.Text = Me.ExerciseNumber.Text
        e.TextBox1.Text = CStr(Me.ValueSet.DecimalValue)
        Dim result As DialogResult = e.ShowDialog
        ' Only OK with non-empty text changes anything; CDec parses using the current culture and
        ' throws on text it cannot convert.
        If result = Windows.Forms.DialogResult.OK Then
            If e.TextBox1.Text <> String.Empty Then
                Me.ValueSet.DecimalValue = CDec(e.TextBox1.Text)
                ' Order matters: the digits are rebuilt first, because choosing a digit and
                ' setting the solution both index into them.
                Me.ValueSet.ValueToDigits()
                Me.ValueSet.DetermineSelectedDigitIndex()
                Me.ValueSet.SetPlaceValue()
                Me.CreateStructure()
                Return True
            End If
        End If
        End Using
        Return False

    End Function

    Public Overrides Function AcquireFormattedSolution() As String

        Return Me.ValueSet.Solution

    End Function

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        Return writer

    End Function

    Public Overrides Function Clone() As Object
        Dim c As PlaceValueExercise = DirectCast(Me.MemberwiseClone(), PlaceValueExercise)

        ' MemberwiseClone copies only the reference, so the value set is cloned to keep the copy's
        ' digits and solution separate from the original's.
        c.ValueSet = DirectCast(Me.ValueSet.Clone(), PlaceValueValueSet)

        c = DirectCast(MyBase.Clone(c), PlaceValueExercise)

        Return c

    End Function

End Class
