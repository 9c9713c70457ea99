' Lays out and draws one exercise that shows a number, an equals sign and its prime factorisation
' as the answer, with an answer line under the answer. The number and solution live in a
' PrimeNumbersValueSet, and the label texts are copied from it. Callers are expected to run
' CreateStructure, then RefreshStructureFormat so that each label measures itself, then
' CalculateDimensions, and only then SetLocationLeft and SetLocationTop, because each step reads
' widths and positions set by the one before. Labels are looked up by the string keys given in
' CreateStructure.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.MyMath

Public Class PrimeNumbersExercise
    Inherits Exercise

    Private _labels As New XLabelCollection
    Private _lines As New XLineCollection
    ''' <summary>
    ''' Replaced by the constructor's argument, so the exercise shares that value set object with
    ''' its caller.
    ''' </summary>
    Private _valueSet As New PrimeNumbersValueSet

    Public Sub New(ByVal valueSet As PrimeNumbersValueSet)
        _valueSet = valueSet
    End Sub

    ''' <summary>
    ''' Clearing first lets this run again without duplicate keys. The order of adding fixes the
    ''' left-to-right order used by the width sum and by SetLocationLeft.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        _labels.Clear()
        _lines.Clear()

        Dim label As New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "number")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "equals")

        label = New XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "answer")

        Dim line As New XLine
        _lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' Texts and fonts must be set before CalculateDimensions on each label, because the layout
    ''' methods read the resulting Width and Height. Only the answer uses keyColor, so it stands out
    ''' on an answer key.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        For Each label As XLabel In _labels
            Select Case label.Key
                Case "number"
                    label.Text = _valueSet.NumericValue.ToString("n0", Globalization.CultureInfo.CurrentCulture)
                    label.Font = font
                    label.Color = color

                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color

                Case "answer"
                    label.Text = _valueSet.Solution
                    label.Font = font
                    label.Color = keyColor

                Case Else
            End Select

            label.CalculateDimensions()
        Next

        For Each line As XLine In _lines
            line.Color = color
        Next
    End Sub

    Public Overrides Sub CalculateDimensions()
        ' Do layout calculations for items in the base class.
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Each label adds its width plus a 2-pixel gap. For example, widths 40, 10 and 60 give
    ''' 40+2+10+2+60+2 = 116 for InnerWidth.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim count As Integer = 0
        Dim width As Integer = 0

        For count = 0 To _labels.Count - 1
            width += _labels(count).Width
            width += 2
        Next

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Height comes from the answer label alone, and all labels share one font after
        ' RefreshStructureFormat.
        InnerHeight = (_labels("answer").Height)
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labels("answer").Width
    End Function

    ''' <summary>
    ''' Labels are placed after the numbering area with the same 2-pixel gap as the width sum. For
    ''' example, left 100, a numbering width of 30 and label widths 40 and 10 put the labels at 130,
    ''' 172 and 184. The line runs from the answer's left edge to the right edge of the column.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        Dim width As Integer = left + ExerciseNumberingAreaWidth

        For Each label As XLabel In _labels
            label.Left = width
            width += label.Width + 2
        Next

        _lines("answerLine").X1 = _labels("answer").Left
        _lines("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' All labels take the top that the base call set. The line is horizontal and sits on the
    ''' bottom edge of the answer label.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        For Each label As XLabel In _labels
            label.Top = Me.Top
        Next

        _lines("answerLine").Y1 = _labels("answer").Top + _labels("answer").Height
        _lines("answerLine").Y2 = _labels("answer").Top + _labels("answer").Height
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labels("answer").Color = keyColor
    End Sub

    ''' <summary>
    ''' Returns True only when the user pressed OK with non-empty text. Cancel leaves the Boolean at
    ''' its default of False. The editor's closing check makes sure the text on OK parses as an
    ''' Integer before CInt runs.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        ' Create the editor.
        Using myEditor As New PrimeNumbersEditor

        ' Load the editor (data -> controls).
        myEditor.GroupBox1.Text = ExerciseNumber.Text
        myEditor.TextBox1.Text = CStr(_valueSet.NumericValue)

        ' Show the editor (modal).
        Dim shwResult As DialogResult = myEditor.ShowDialog()

        ' Post-processing of dialog results (controls -> data).
        Dim blnExerciseChanged As Boolean
        If shwResult = Windows.Forms.DialogResult.OK Then
            If Not myEditor.TextBox1.Text = String.Empty Then
                _valueSet.NumericValue = CInt(myEditor.TextBox1.Text)
                ' The solution text is rebuilt here, but the labels show the new values only after
                ' RefreshStructureFormat runs again.
                _valueSet.CalculateSolution()
                blnExerciseChanged = True
            Else
                blnExerciseChanged = False
            End If
        End If

        ' Let the caller know if the user changed the exercise.
        Return blnExerciseChanged
        End Using
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Common.AnswerLineProperties)
        _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Every label and both ends of every line move by the same amount, so their relative layout is
    ''' kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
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

    ''' <summary>
    ''' MemberwiseClone copies references, so the value set, both collections and the exercise
    ''' number are replaced with their own Clone results. This way the copy does not share these
    ''' objects with the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedExercise As PrimeNumbersExercise = CType(MemberwiseClone(), PrimeNumbersExercise)
        clonedExercise._valueSet = CType(_valueSet.Clone, PrimeNumbersValueSet)


        clonedExercise._labels = CType(_labels.Clone, XLabelCollection)
        clonedExercise._lines = CType(_lines.Clone, XLineCollection)
        clonedExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)

        Return clonedExercise
    End Function

    ''' <summary>
    ''' The answer label is drawn only when drawKey is set, so a sheet without the key hides the
    ''' solution. Lines are drawn only while they are visible.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each label As XLabel In _labels
            If label.Key = "answer" Then
                If drawKey Then
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next

        For Each line As XLine In _lines
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next
    End Sub

    Public Overrides Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
