''' <summary>
''' Class object that encapsulates the functionality and properties of an ScientificNotationExercise
''' </summary>
Public Class ScientificNotationExercise
    Inherits Items.Exercise

#Region "Fields"
    ''' <summary>
    ''' Keyed label collection. CreateStructure fills it with five keys: "number", "equals",
    ''' "coefficient", "multiplier" and "exponent". Most other methods look labels up by these keys,
    ''' so CreateStructure must run before them.
    ''' </summary>
    Private _labels As New Components.XLabelCollection
    Private _lines As New Components.XLineCollection

    ' ValueSet properties
    Private _valueSet As New ScientificNotationValueSet
    ''' <summary>
    ''' Holds the number and its derived strings that the labels display. Clone replaces it with a
    ''' copy, so a cloned exercise does not share it with the original.
    ''' </summary>
    Friend Property ValueSet() As ScientificNotationValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As ScientificNotationValueSet)
            _valueSet = value
        End Set
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Only the value set is stored here. The label and line collections stay empty until
    ''' CreateStructure is called.
    ''' </summary>
    Sub New(ByVal valueSet As ScientificNotationValueSet)
        Me.ValueSet = valueSet

    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Rebuilds the exercise from scratch, so it can be called again without duplicating keys. The
    ''' exponent is the only label with Near alignment; the other four use Far. Text, fonts and
    ''' colors are set later by RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        ' Remove all existing labels and lines
        _labels.Clear()
        _lines.Clear()

        Dim label As New Components.XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "number")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "equals")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "coefficient")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Far
        _labels.Add(label, "multiplier")

        label = New Components.XLabel
        label.Alignment = StringAlignment.Near
        _labels.Add(label, "exponent")

        ' Create Lines
        Dim line As New Components.XLine
        _lines.Add(line, "answerLine")

    End Sub

    ''' <summary>
    ''' Must run after CreateStructure and after the value set's CalculateSolution, because it
    ''' copies the derived strings into the labels. It also measures every label, which
    ''' CalculateDimensions, AcquireAnswerLabelWidth and SetLocationLeft depend on. A missing font
    ''' falls back to a 12-point sans-serif font.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
        ' Assign formatting, location, etc for all labels, lines, etc.
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If
        Me.Color = color

        ' Create a font to represent exponent values
        Dim x = CSng(font.Size * 0.6)
        ' The exponent is drawn at 60% of the base size. For example, a 12-point font gives a
        ' 7.2-point exponent.
        Dim exponentFont As New Font(font.FontFamily, x, font.Style)

        ' Iterate through our labels
        For Each label As Components.XLabel In _labels
            ' Only the equals label gets its color inside this loop. The other four are colored
            ' after the loop, depending on the task.
            Select Case label.Key
                Case "number"
                    label.Text = ValueSet.NumberFormatted
                    label.Font = font

                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color

                Case "coefficient"
                    label.Text = ValueSet.Coefficient
                    label.Font = font

                Case "multiplier"
                    ' The multiplier label shows the multiplication symbol followed by " 10", and
                    ' the exponent label is placed directly after it.
                    label.Text = My.Resources.SymbolMultiplication & " 10"
                    label.Font = font

                Case "exponent"
                    label.Text = ValueSet.Exponent
                    label.Font = exponentFont
            End Select
            ' Measured after text and font are assigned so that Width and Height reflect the new
            ' content.
            label.CalculateDimensions()
        Next

        ' Apply colors
        If ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            ' The key color marks whichever side the student must supply. For NotationToNumber
            ' that is the plain number; otherwise it is the coefficient, multiplier and exponent
            ' together.
            _labels("number").Color = keyColor
            _labels("coefficient").Color = color
            _labels("multiplier").Color = color
            _labels("exponent").Color = color
        Else
            _labels("number").Color = color
            _labels("coefficient").Color = keyColor
            _labels("multiplier").Color = keyColor
            _labels("exponent").Color = keyColor
        End If
        ' This color can later be overridden by SetAnswerLineOptions.
        For Each line As Components.XLine In _lines
            line.Color = color
        Next

    End Sub

    ''' <summary>
    ''' Sums the label sizes measured in RefreshStructureFormat, so that method must have run first.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        ' Set mathset width totals are variable so start with 0
        Dim x As Integer
        ' Add current width totals for all labels/lines in mathset
        For Each label As Components.XLabel In _labels
            ' Adds a 2-pixel gap after every label except the multiplier, which keeps "× 10"
            ' touching its exponent. For example, widths 40, 10, 20, 25 and 8 give 103 plus four
            ' gaps, so 111.
            x += label.Width
            If label.Key <> "multiplier" Then
                x += 2
            End If
        Next
        ' Set width properties of this object to the total
        Me.InnerWidth = x
        ' The outer width also reserves room for the exercise number drawn to the left.
        Me.OuterWidth = x + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the number label's height is used. The smaller exponent font does not change the
        ' row height.
        Me.InnerHeight = _labels("number").Height
    End Sub

    ''' <summary>
    ''' Returns the width of the answer part only. For notation answers it is the sum of the three
    ''' notation labels, with no gaps added.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        If ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            Return _labels("number").Width
        Else
            Return _labels("coefficient").Width + _labels("multiplier").Width + _labels("exponent").Width
        End If
    End Function

    ''' <summary>
    ''' Lays the labels out left to right after the numbering area. NotationToNumber reads
    ''' "coefficient × 10^exponent = number"; the other task reads "number = coefficient ×
    ''' 10^exponent". For example, left 100 with a 30-pixel numbering area starts the first label at
    ''' 130.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' Set the Left value of each label, incrementing tracking counter
        Dim currentLeftValue As Integer = left + Me.ExerciseNumberingAreaWidth
        If ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            _labels("coefficient").Left = currentLeftValue
            currentLeftValue += _labels("coefficient").Width
            currentLeftValue += 2

            _labels("multiplier").Left = currentLeftValue
            currentLeftValue += _labels("multiplier").Width
            _labels("exponent").Left = currentLeftValue
            currentLeftValue += _labels("exponent").Width
            currentLeftValue += 2

            _labels("equals").Left = currentLeftValue
            currentLeftValue += _labels("equals").Width
            currentLeftValue += 2

            _labels("number").Left = currentLeftValue
            currentLeftValue += _labels("number").Width

            ' The answer line runs from the answer's left edge to 5 pixels short of the column's
            ' right edge.
            _lines("answerLine").X1 = _labels("number").Left
            _lines("answerLine").X2 = left + columnWidth - 5
        Else
            _labels("number").Left = currentLeftValue
            currentLeftValue += _labels("number").Width
            currentLeftValue += 2

            _labels("equals").Left = currentLeftValue
            currentLeftValue += _labels("equals").Width
            currentLeftValue += 2

            _labels("coefficient").Left = currentLeftValue
            currentLeftValue += _labels("coefficient").Width
            currentLeftValue += 2

            _labels("multiplier").Left = currentLeftValue
            currentLeftValue += _labels("multiplier").Width
            _labels("exponent").Left = currentLeftValue
            currentLeftValue += _labels("exponent").Width


            ' Here the line starts under the coefficient and runs to the full column edge.
            _lines("answerLine").X1 = _labels("coefficient").Left
            _lines("answerLine").X2 = left + columnWidth
        End If

    End Sub

    ''' <summary>
    ''' Every label, including the exponent, gets the same top. The exponent's smaller font at that
    ''' top leaves it sitting raised, like a superscript.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)

        ' Loop through labels, setting top value
        For Each label As Components.XLabel In _labels
            label.Top = Me.Top
        Next

        ' In both tasks the answer line's height comes from the coefficient label's bottom edge,
        ' even when the answer is the number.
        _lines("answerLine").Y1 = _labels("coefficient").Top + _labels("coefficient").Height
        _lines("answerLine").Y2 = _labels("coefficient").Top + _labels("coefficient").Height

    End Sub

    ''' <summary>
    ''' Repeats the color split from RefreshStructureFormat. It uses the Color stored there for the
    ''' non-answer labels, so only the key color changes.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)

        If ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            _labels("number").Color = keyColor
            _labels("coefficient").Color = Me.Color
            _labels("multiplier").Color = Me.Color
            _labels("exponent").Color = Me.Color
        Else
            _labels("number").Color = Me.Color
            _labels("coefficient").Color = keyColor
            _labels("multiplier").Color = keyColor
            _labels("exponent").Color = keyColor
        End If

    End Sub

    ''' <summary>
    ''' Opens the editor with the current number. On OK with non-empty text, the text is converted
    ''' to the Decimal Number; non-numeric text makes this conversion throw. The solution strings
    ''' are then recomputed and True is returned. Cancel or empty text falls through and returns
    ''' False. The labels keep their old text until RefreshStructureFormat runs again.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using scientificNotationEditor As New ScientificNotationEditor
        scientificNotationEditor.GroupBox1.Text = ExerciseNumber.Text
        ' set the textboxes
        scientificNotationEditor.TextBox1.Text = ValueSet.Number
        ' show the dialog
        Dim result As DialogResult = scientificNotationEditor.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then
            If scientificNotationEditor.TextBox1.Text <> String.Empty Then
                ' Set values
                ValueSet.Number = scientificNotationEditor.TextBox1.Text
                ValueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using

    End Function

    ''' <summary>
    ''' Returns the answer as text. For NotationToNumber this is the formatted number. Otherwise,
    ''' coefficient "1.5" and exponent "3" give "1.5", the multiplication symbol, then " 10^3".
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String

        Dim solution As String

        If ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            solution = ValueSet.NumberFormatted
        Else
            solution = ValueSet.Coefficient & " " & My.Resources.SymbolMultiplication + " 10^" & ValueSet.Exponent
        End If

        Return solution

    End Function

    ''' <summary>
    ''' Applied after RefreshStructureFormat, these options override the answer line's color.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
        _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
        _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Shifts the whole layout by a fixed amount, keeping each label's and line's position relative
    ''' to the others.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As Components.XLabel In _labels
            label.Left += leftAdjustment
        Next
        For Each line As Components.XLine In _lines
            line.X1 += leftAdjustment
            line.X2 += leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Same as AdjustLocationLeft, but applied vertically to label tops and to both line end
    ''' points.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As Components.XLabel In _labels
            label.Top += topAdjustment
        Next
        For Each line As Components.XLine In _lines
            line.Y1 += topAdjustment
            line.Y2 += topAdjustment
        Next
    End Sub


    ''' <summary>
    ''' MemberwiseClone copies references, so the value set, both collections and the exercise
    ''' number are cloned again. Without this, the copy would move and recolor the original's
    ''' labels.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim instance As ScientificNotationExercise = MemberwiseClone()

        instance.ValueSet = ValueSet.Clone
        instance._labels = _labels.Clone
        instance._lines = _lines.Clone
        instance.ExerciseNumber = ExerciseNumber.Clone

        Return instance
    End Function

    ''' <summary>
    ''' The answer labels are drawn only when drawKey is set, which leaves the answer line blank on
    ''' a worksheet. The question labels and equals sign are always drawn.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' exercise number
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        ' labels       
        If ValueSet.Task = ScientificNotationTaskEnumeration.NotationToNumber Then
            For Each label As Components.XLabel In _labels
                If label.Key = "number" Then
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next
        Else
            For Each label As Components.XLabel In _labels
                If label.Key = "coefficient" Or label.Key = "multiplier" Or label.Key = "exponent" Then
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next

        End If

        ' line
        For Each line As Components.XLine In _lines
            ' A line hidden through SetAnswerLineOptions is skipped entirely.
            If line.Visible Then
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        Next

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

    End Function


#End Region

End Class
