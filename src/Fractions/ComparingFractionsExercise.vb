Namespace Fractions

    ''' <summary>
    ''' One exercise that compares two fractions. The answer is the sign &gt;, &lt; or =, which is
    ''' drawn only on the key over an answer line.
    ''' </summary>
    Public Class ComparingFractionsExercise
        Inherits Items.Exercise

        Private _labels As New Components.XLabelCollection
        Private _lines As New Components.XLineCollection
        Public Property Fraction1 As Components.XFractionLabel = New Components.XFractionLabel
        Public Property Fraction2 As Components.XFractionLabel = New Components.XFractionLabel
        Public Property Solution As String = String.Empty
        Public Property FractionValueGroup As FractionGroup

        ''' <summary>
        ''' FractionValueGroup stays Nothing after this constructor. It must be assigned before
        ''' CalculateSolution, WriteXml, Edit or Clone is called, because each of them reads it.
        ''' </summary>
        Public Sub New()
            ' required as default constructor for clone procedure
        End Sub

        ''' <summary>
        ''' Solution stays empty here. CalculateSolution must be called separately before the sign
        ''' can appear.
        ''' </summary>
        Public Sub New(ByVal fractionValueGroup As FractionGroup)
            Me.FractionValueGroup = fractionValueGroup
            UpdateValues(fractionValueGroup)
        End Sub

        ''' <summary>
        ''' Must run before RefreshStructureFormat and the layout methods, because they look up the
        ''' "answer" label and the "answerLine" line by key.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            ' clear the values
            _labels.Clear()
            _lines.Clear()

            ' create the XLabel objects
            Dim label As New Components.XLabel
            ' Draw matches the key "answer" to hide this label unless it is drawing the key.
            _labels.Add(label, "answer")

            Dim line As New Components.XLine
            _lines.Add(line, "answerLine")
        End Sub

        Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal reducedFont As System.Drawing.Font, ByVal color As Color, ByVal keyColor As Color)
            Fraction1.Update(font, reducedFont, color, keyColor)
            Fraction2.Update(font, reducedFont, color, keyColor)

            ' Solution is copied into the label only here, so the label does not pick up a later
            ' change until the next refresh.
            _labels.Item("answer").Text = Solution
            _labels.Item("answer").Font = font
            _labels.Item("answer").Color = keyColor
            _labels.Item("answer").Alignment = StringAlignment.Center
            ' SetAnswerLineOptions also sets the line color. Whichever of the two runs later
            ' decides the color.
            For Each line As Components.XLine In _lines
                line.Color = color
            Next
        End Sub

        ''' <summary>
        ''' Only the first two fractions of the group are compared, using the operators defined on
        ''' Fraction. The group must hold at least two fractions.
        ''' </summary>
        Public Overrides Sub CalculateSolution()
            ' get the two fractions
            Dim number1 As Fraction = FractionValueGroup.Fractions(0)
            Dim number2 As Fraction = FractionValueGroup.Fractions(1)
            If number1 > number2 Then
                Solution = ">"
            ElseIf number1 < number2 Then
                Solution = "<"
            Else
                Solution = "="
            End If
        End Sub

        ''' <summary>
        ''' Copies the fraction values into the display labels only. Solution is not recalculated
        ''' here, which is why Edit calls CalculateSolution afterwards.
        ''' </summary>
        Public Sub UpdateValues(ByVal fractionValueGroup As FractionGroup)
            ' get the values from the passed object
            Dim numerator As Integer = fractionValueGroup.Fractions(0).Numerator
            Dim denominator As Integer = fractionValueGroup.Fractions(0).Denominator
            Dim cardinalNumber As Integer = fractionValueGroup.Fractions(0).CardinalNumber
            Fraction1.SetValues(numerator, denominator, cardinalNumber)

            ' get the values from the passed object
            numerator = fractionValueGroup.Fractions(1).Numerator
            denominator = fractionValueGroup.Fractions(1).Denominator
            cardinalNumber = fractionValueGroup.Fractions(1).CardinalNumber
            Fraction2.SetValues(numerator, denominator, cardinalNumber)
        End Sub

        ''' <summary>
        ''' The fraction and label widths must be measured before the exercise width is summed from
        ''' them.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            ' calculate the fraction dimensions
            Fraction1.CalculateDimensions()
            Fraction2.CalculateDimensions()

            ' calculate the label dimensions
            For Each label As Components.XLabel In _labels
                label.CalculateDimensions()
            Next

            ' calculate exercise width and height
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub


        ''' <summary>
        ''' For example, fractions 20 and 30 wide with a sign 10 wide give 20 + 4 + 10 + 4 + 30 =
        ''' 68. The gaps must match the offsets used in SetLocationLeft.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            Dim exerciseWidth As Integer
            ' calculate the exercise width
            ' get the width of the first fraction
            exerciseWidth += Fraction1.Width

            ' add 4 pixels to account for space left (and right) of the comparison symbol
            exerciseWidth += 4

            ' add the width of the sign (= or > or <) label
            exerciseWidth += _labels.Item("answer").Width
            ' The gap to the right of the sign.
            exerciseWidth += 4
            exerciseWidth += Fraction2.Width

            Me.InnerWidth = exerciseWidth
            Me.OuterWidth = exerciseWidth + ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            ' The height comes from Fraction1 alone. Fraction2 and the sign label are not measured
            ' here.
            InnerHeight = Fraction1.Height
        End Sub


        ''' <summary>
        ''' The positions repeat the sums in CalculateInnerWidthHorizontal, so a change to a gap has
        ''' to be made in both places.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal Left As Integer, ByVal ColumnWidth As Integer)
            ' call base procedure which sets the left side of the rectangle
            MyBase.SetLocationLeft(Left, ColumnWidth)

            ' set the left of the first fraction
            Dim nextLeft As Integer = Left
            nextLeft += ExerciseNumberingAreaWidth
            Fraction1.SetHorizontalLeft(nextLeft)

            ' add width of the first fraction plus 4
            nextLeft += Fraction1.Width + 4
            ' This uses widths set by CalculateDimensions, so that must run first.
            _labels.Item("answer").Left = nextLeft

            ' add the width of comparison sign (= or > or <) label plus 4
            nextLeft += _labels.Item("answer").Width + 4

            ' set the left of the second fraction
            Fraction2.SetHorizontalLeft(nextLeft)

            ' set answer line horizontals
            _lines.Item("answerLine").X1 = _labels.Item("answer").Left
            _lines.Item("answerLine").X2 = _labels.Item("answer").Left + _labels.Item("answer").Width
        End Sub

        Public Overrides Sub SetLocationTop(ByVal Top As Integer)
            ' call base procedure which sets the top of the rectangle
            MyBase.SetLocationTop(Top)

            ' set the fraction tops
            Fraction1.SetLocationTop(Top)
            Fraction2.SetLocationTop(Top)

            ' set position of top of answer label
            Dim labelTop As Integer = Top + Fraction1.Height \ 2 - _labels.Item("answer").Height \ 2
            _labels.Item("answer").Top = labelTop

            ' set answer line verticals
            _lines.Item("answerLine").Y1 = _labels.Item("answer").Top + _labels.Item("answer").Height
            _lines.Item("answerLine").Y2 = _labels.Item("answer").Top + _labels.Item("answer").Height
        End Sub

        ''' <summary>
        ''' Shifts every part by the same amount instead of laying the exercise out again, so
        ''' relative positions are kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            ' call base procedure which sets the left of the rectangle
            MyBase.AdjustLocationLeft(leftAdjustment)

            Fraction1.AdjustLocationLeft(leftAdjustment)
            Fraction2.AdjustLocationLeft(leftAdjustment)

            For Each label As Components.XLabel In _labels
                label.Left += leftAdjustment
            Next

            ' adjust the x coordinates of the answer line
            For Each line As Components.XLine In _lines
                line.X1 += leftAdjustment
                line.X2 += leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            ' call base procedure which sets the bottom of the rectangle
            MyBase.AdjustLocationTop(topAdjustment)

            ' adjust the vertical location of each numerator, denominator, and fraction bar
            Fraction1.AdjustLocationTop(topAdjustment)
            Fraction2.AdjustLocationTop(topAdjustment)

            For Each label As Components.XLabel In _labels
                label.Top += topAdjustment
            Next

            For Each line As Components.XLine In _lines
                line.Y1 += topAdjustment
                line.Y2 += topAdjustment
            Next
        End Sub

        Public Function AcquireMaxWholeNumberWidth() As Integer

            ' On equal widths the second value is returned, which is the same number anyway.
            Dim width1 As Integer = Fraction1.CardinalNumber.Width
            Dim width2 As Integer = Fraction2.CardinalNumber.Width

            If width1 > width2 Then
                Return width1
            Else
                Return width2
            End If

        End Function

        Public Function AcquireMaxFractionWidth() As Integer

            Dim width1 As Integer = Fraction1.MaxFractionWidth
            Dim width2 As Integer = Fraction2.MaxFractionWidth
            If width1 >= width2 Then
                Return width1
            Else
                Return width2
            End If

        End Function

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            ' The answer line here takes its length from the sign label in SetLocationLeft, not
            ' from AnswerLineWidth.
            Return 0

        End Function


        ''' <summary>
        ''' These options replace the line color set in RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
            ' set whether the answer line is visible
            _lines.Item("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
            _lines.Item("answerLine").Color = answerLineOptions.MyAnswerLineColor
            _lines.Item("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            _lines.Item("answerLine").Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            ' the only areas that can apply the key color are the answers
            _labels.Item("answer").Color = keyColor
        End Sub

        ''' <summary>
        ''' Lines are drawn last, so they paint over the labels and fractions.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            '  draw the exercise number
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            ' draw the fractions
            Fraction1.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Fraction2.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            ' draw the labels
            For Each label As Components.XLabel In _labels
                ' The worksheet shows only the empty answer line. The sign is drawn only when
                ' drawKey is set.
                If label.Key = "answer" Then
                    ' the answer is flagged as draw key so only draw if in draw key mode
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next

            ' draw the lines
            For Each line As Components.XLine In _lines
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End Sub

        Public Overrides Function AcquireFormattedSolution() As String

            Return Solution

        End Function

        ''' <summary>
        ''' A writer that is Nothing is returned unchanged and nothing is written. Each fraction
        ''' writes its own element inside "exercise".
        ''' </summary>
        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' writes the exercise to the data store 

            If writer IsNot Nothing Then
                ' write exercise node
                writer.WriteStartElement("exercise")

                For n As Integer = 0 To FractionValueGroup.Fractions.Count - 1
                    writer = FractionValueGroup.Fractions(n).WriteXml(writer)
                Next

                writer.WriteEndElement()
            End If
            Return writer

        End Function

        ''' <summary>
        ''' On OK the edited group replaces the current one, the fraction labels and Solution are
        ''' updated, and the answer label text follows at the next RefreshStructureFormat. On cancel
        ''' nothing changes.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            ' opens the Editor and returns true if value selected, false otherwise

            Using comparingFractionsEditor As New ComparingFractionsEditor
                comparingFractionsEditor.GroupBox1.Text = ExerciseNumber.Text
                comparingFractionsEditor.Setup(FractionValueGroup)
                Dim result As DialogResult = comparingFractionsEditor.ShowDialog()

                If result = DialogResult.OK Then
                    FractionValueGroup = comparingFractionsEditor.AcquireEditedValues()
                    UpdateValues(FractionValueGroup)
                    CalculateSolution()
                    Return True
                Else
                    Return False
                End If
            End Using

        End Function

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references. Each reference member is replaced below so that
            ' the clone shares no fraction group, labels, lines or number with the original.
            Dim obj As ComparingFractionsExercise = CType(MyBase.MemberwiseClone(), ComparingFractionsExercise)

            ' manually clone each component
            obj.FractionValueGroup = CType(FractionValueGroup.Clone(), FractionGroup)
            obj.Fraction1 = CType(Fraction1.Clone(), Components.XFractionLabel)
            obj.Fraction2 = CType(Fraction2.Clone(), Components.XFractionLabel)

            ' clone the collections (labels, lines)
            obj._labels = CType(_labels.Clone(), Components.XLabelCollection)
            obj._lines = CType(_lines.Clone(), Components.XLineCollection)

            obj.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)
            Return obj
        End Function

    End Class

End Namespace
