' Lays out one factors exercise as a right-aligned number label, then a left-aligned answer label
' with an answer line under it, all filled from a FactorsValueSet. CreateStructure must run first
' to build the keyed labels and the line. RefreshStructureFormat then sets text, font and color
' and measures each label. CalculateDimensions sums those measurements, and SetLocationLeft and
' SetLocationTop place the elements from them, so positioning only works after a refresh. Draw
' always renders the number and any visible line but the answer only when the key is drawn, and
' Edit changes the number through a dialog and recomputes the solution.
Imports System.Globalization
Imports System.Xml

Imports ZallaLor.MathResourceStudio6.Components

Public Class FactorsExercise
    Inherits Items.Exercise

#Region "Fields (3)"

    ''' <summary>
    ''' Labels are fetched by the keys "number" and "answer" and also iterated in the order they
    ''' were added, which SetLocationLeft relies on to place the number before the answer.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _lines As New Components.XLineCollection
    ''' <summary>
    ''' The constructor replaces this with the object it is given, so the exercise and its caller
    ''' hold the same value set; changes made by Edit are seen by both until Clone gives a copy its
    ''' own.
    ''' </summary>
    Private _valueSet As New FactorsValueSet

#End Region 'Fields

#Region "Constructors (1)"

    Public Sub New(ByVal valueSet As FactorsValueSet)
        _valueSet = valueSet
    End Sub

#End Region 'Constructors

#Region "Methods (17)"

    ' Public Methods (15) 

    Public Overrides Sub CreateStructure()
        ' Clearing first means a repeated call rebuilds one label pair and one line rather than
        ' adding a second set under the same keys.
        _labels.Clear()
        _lines.Clear()

        ' create structure
        Dim label As New Components.XLabel
        ' Far alignment right-aligns the number, so numbers of different lengths end at the same
        ' edge before the answer.
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "number")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "answer")

        Dim line As New Components.XLine
        _lines.Add(line, "answerLine")
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font,
                                      ByVal color As Color,
                                      ByVal keyColor As Color)
        ' Only the two known keys get text and font; any other label keeps what it had but is
        ' still measured below.
        For Each label As XLabel In _labels
            Select Case label.Key
                Case "number"
                    ' The n0 format adds group separators and no decimals, so 12345 shows as
                    ' 12,345 under an English culture.
                    label.Text = _valueSet.NumericValue.ToString("n0", CultureInfo.CurrentCulture)
                    label.Font = font
                    label.Color = color
                Case "answer"
                    label.Text = _valueSet.Solution
                    label.Font = font
                    ' The answer uses the key color rather than the normal color, which lets
                    ' ApplyKeyColorChange recolor it alone later.
                    label.Color = keyColor
                Case Else
                    ' everything else
            End Select
            ' Measuring here is what supplies the widths and heights used by CalculateDimensions,
            ' SetLocationLeft and AcquireAnswerLabelWidth.
            label.CalculateDimensions()
        Next

        For Each line As XLine In _lines
            line.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Both steps read measured label sizes, so this must follow RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim i As Integer = 0
        Dim newWidth As Integer = 0

        ' Each label adds its width plus 2, and the total gets 8 more: labels 30 and 50 wide give
        ' 30 + 2 + 50 + 2 + 8 = 92.
        For i = 0 To _labels.Count - 1
            newWidth += _labels(i).Width
            newWidth += 2
        Next
        newWidth += 8

        InnerWidth = newWidth
        ' Set OuterWidth here so as to be able to centered problem in column
        OuterWidth = newWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the answer label's height is used, since every label shares one top row.
        InnerHeight = _labels("answer").Height
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' The width comes from the answer text measured in RefreshStructureFormat, so it is stale
        ' until that runs.
        Return _labels("answer").Width
    End Function

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim label As XLabel
        ' Content starts 4 past the numbering area, and the number label is followed by an extra
        ' gap of 8: with left 100, numbering width 20 and number width 30, the number sits at 124
        ' and the answer at 162.
        Dim _left As Integer = left + ExerciseNumberingAreaWidth + 4
        For Each label In _labels
            If label.Key = "number" Then
                label.Left = _left
                _left += label.Width + 8
            Else
                label.Left = _left
                _left += label.Width
            End If
        Next
        ' The line runs from the answer's left edge to the column's right edge, so it spans the
        ' rest of the column however short the answer is.
        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        ' All elements have same top location
        For Each label As XLabel In _labels
            ' Me.Top is read after MyBase.SetLocationTop has run rather than using the argument
            ' directly.
            label.Top = Me.Top
        Next

        ' Both ends sit on the answer label's bottom edge, giving a horizontal underline.
        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub

    ''' <summary>
    ''' Necessitated by the key color being changed from the options panel
    ''' </summary>
    ''' <param name="keyColor">New key color</param>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the answer label is recolored; the number label keeps its normal color.
        _labels("answer").Color = keyColor
    End Sub

    Public Overrides Function Edit() As Boolean
        Using editor As New FactorsEditor

        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = _valueSet.NumericValue

        Dim value As DialogResult = editor.ShowDialog()

        If value = Windows.Forms.DialogResult.OK Then
            ' Cancelling, or confirming with an empty box, leaves the value set untouched and
            ' returns False.
            If editor.TextBox1.Text <> String.Empty Then
                _valueSet.NumericValue = editor.TextBox1.Text
                ' Solution is stored, not derived, so it must be recomputed here; the answer
                ' label's text only changes on the next RefreshStructureFormat.
                _valueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using

        Return False
    End Function

    ''' <summary>
    ''' Used to fill the answer bank
    ''' </summary>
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
        ' Every label and both ends of every line move by the same amount, keeping their relative
        ' layout.
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each label As XLabel In _labels
            label.Left = label.Left + leftAdjustment
        Next

        For Each line As XLine In _lines
            line.X1 = line.X1 + leftAdjustment
            line.X2 = line.X2 + leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each label As XLabel In _labels
            label.Top = label.Top + topAdjustment
        Next

        For Each line As XLine In _lines
            line.Y1 = line.Y1 + topAdjustment
            line.Y2 = line.Y2 + topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone leaves the copy sharing the original's collections, value set and number
        ' label, so each is replaced with its own clone.
        Dim factorsExercise As FactorsExercise = CType(MemberwiseClone(),
                                                       FactorsExercise)
        factorsExercise._valueSet = CType(_valueSet.Clone(), FactorsValueSet)
        factorsExercise._labels = CType(_labels.Clone(), Components.XLabelCollection)
        factorsExercise._lines = CType(_lines.Clone(), Components.XLineCollection)
        factorsExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)
        Return factorsExercise
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics,
                              ByVal offsetLeft As Integer,
                              ByVal offsetTop As Integer,
                              ByVal zoom As Single,
                              ByVal myStringFormat As StringFormat,
                              ByVal drawKey As Boolean,
                              ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' The answer label is the solution key and is drawn only when drawKey is set; every other
        ' label is always drawn.
        For Each element As Object In _labels
            Dim label As Components.XLabel = CType(element, Components.XLabel)
            Select Case label.Key
                Case "answer"
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Case Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End Select
        Next

        For Each element As Object In _lines
            Dim line As Components.XLine = CType(element, Components.XLine)
            ' Visibility comes from SetAnswerLineOptions, so hidden lines are skipped here.
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

#End Region 'Methods

End Class
