' Builds one worksheet exercise that converts between a mixed number and an improper fraction, in
' the direction set by the value set's MixedToImproper flag. MixedNumber is the single source of
' values: the constructor and UpdateValues fill the mixed display from it, and CalculateSolution
' fills the improper display, reducing only the answer side when lowest terms are asked for.
' CreateStructure has to run before formatting, layout or drawing, because the equals label and
' answer line are looked up by key. CalculateDimensions has to run before SetLocationLeft and
' SetLocationTop, which place the parts using the widths and heights it computes. Draw always
' shows the question side and shows the answer side only when drawing the key.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Components

Namespace Fractions
    Public Class MixedToImproperExercise
        Inherits Exercise

        ''' <summary>
        ''' Holds the conversion direction and the stored mixed number, and Edit writes edited
        ''' values back into it; the parameterless constructor leaves a fresh default set here.
        ''' </summary>
        Private m_valueSet As MixedToImproperValueSet = New MixedToImproperValueSet
        ''' <summary>
        ''' Keyed collections filled by CreateStructure; formatting, layout and drawing reach the
        ''' "equals" label and the "answerLine" line by these names.
        ''' </summary>
        Private m_labels As XLabelCollection = New XLabelCollection
        Private m_lines As XLineCollection = New XLineCollection
        ''' <summary>
        ''' Set only by the parameterised constructor and read in place of the AnswersInLowestTerms
        ''' property; it decides whether the answer side is reduced.
        ''' </summary>
        Private m_answersInLowestTerms As Boolean

        ''' <summary>
        ''' Question side when MixedToImproper is True, answer side otherwise.
        ''' </summary>
        Public Property MixedNumberDisplay As New XFractionLabel

        ''' <summary>
        ''' Answer side when MixedToImproper is True, question side otherwise; it stays empty until
        ''' CalculateSolution runs.
        ''' </summary>
        Public Property ImproperFractionDisplay As New XFractionLabel

        Public Property MixedNumber As Fraction


        Public Property AnswersInLowestTerms As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Fills only the mixed display; the improper display waits for CalculateSolution, and the
        ''' structure waits for CreateStructure.
        ''' </summary>
        Public Sub New(valueSet As MixedToImproperValueSet, answersInLowestTerms As Boolean)
            If valueSet Is Nothing Then
                Throw New ArgumentNullException("valueSet")
            End If
            m_valueSet = valueSet
            m_answersInLowestTerms = answersInLowestTerms

            Dim mixedNumerator = valueSet.MixedNumber.Numerator
            Dim mixedDenominator = valueSet.MixedNumber.Denominator
            Dim mixedCardinalNumber As Integer = valueSet.MixedNumber.CardinalNumber

            ' Reduces only when the mixed number is the answer, e.g. 3 4/6 with lowest terms gives
            ' GCD(4, 6) = 2 and shows 3 2/3; as the question it is shown as stored.
            If Not m_valueSet.MixedToImproper Then
                If m_answersInLowestTerms Then
                    Dim m_gcd As Integer = GCD(mixedNumerator, mixedDenominator)
                    mixedNumerator \= m_gcd
                    mixedDenominator \= m_gcd
                End If
            End If

            MixedNumberDisplay.SetValues(mixedNumerator, mixedDenominator, mixedCardinalNumber)

            ' A separate clone, so the unreduced parts stay here for CalculateSolution and
            ' editing, while the display above may hold reduced ones.
            MixedNumber = DirectCast(valueSet.MixedNumber.Clone(), Fraction)
        End Sub

        Public Overrides Sub CreateStructure()
            ' Clearing first lets repeated calls rebuild the structure without adding a second
            ' item under the same key.
            m_lines.Clear()
            m_labels.Clear()
            m_labels.Add(New XLabel(), "equals")
            m_lines.Add(New XLine(), "answerLine")
        End Sub

        ''' <summary>
        ''' The answer side takes keyColor for both of its colours, while the question side takes
        ''' the normal colour with keyColor as its second colour.
        ''' </summary>
        Public Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color)
            If m_valueSet.MixedToImproper Then
                MixedNumberDisplay.Update(font, reducedFont, color, keyColor)
                ImproperFractionDisplay.Update(font, reducedFont, keyColor, keyColor)
            Else
                MixedNumberDisplay.Update(font, reducedFont, keyColor, keyColor)
                ImproperFractionDisplay.Update(font, reducedFont, color, keyColor)
            End If

            m_labels("equals").Text = My.Resources.SymbolEquivalent
            m_labels("equals").Font = font
            m_labels("equals").Color = color
            m_labels("equals").Alignment = StringAlignment.Center
            ' SetAnswerLineOptions also sets the answer line colour, so whichever of the two runs
            ' last decides it.
            For Each line In m_lines
                line.Color = color
            Next
        End Sub

        Public Overrides Sub CalculateSolution()
            Dim numerator As Integer = MixedNumber.Numerator
            Dim denominator As Integer = MixedNumber.Denominator
            Dim cardinal As Integer = MixedNumber.CardinalNumber
            ' Folds the whole part into the numerator, e.g. 2 3/4 gives 2 * 4 + 3 = 11, so 11/4
            ' with cardinal 0.
            numerator = cardinal * denominator + numerator
            denominator = denominator
            cardinal = 0

            ' Only an improper-fraction answer is reduced: 1 2/4 gives 6/4, GCD 2, so 3/2. In the
            ' other direction the question stays unreduced at 6/4.
            If m_valueSet.MixedToImproper Then
                If m_answersInLowestTerms Then
                    Dim m_gcd As Integer = GCD(numerator, denominator)
                    numerator = numerator \ m_gcd
                    denominator = denominator \ m_gcd
                End If
            End If

            ImproperFractionDisplay.SetValues(numerator, denominator, cardinal)
        End Sub

        ''' <summary>
        ''' Euclid's algorithm on absolute values, with the larger value first so the first Mod is
        ''' taken against the smaller one.
        ''' </summary>
        Private Shared Function GCD(value1 As Integer, value2 As Integer) As Integer
            value1 = Math.Abs(value1)
            value2 = Math.Abs(value2)
            If value1 < value2 Then
                Dim tempValue = value1
                value1 = value2
                value2 = tempValue
            End If

            ' With a zero divisor (for example a zero numerator) it returns 1, so callers dividing
            ' by the result keep their values, e.g. 0/4 stays 0/4.
            If value2 = 0 Then
                Return 1
            End If
            ' Trace for GCD(6, 4): r = 2, then value1 = 4, value2 = 2, r = 0, so it returns 2.
            Dim r = value1 Mod value2
            Do While r <> 0
                value1 = value2
                value2 = r
                r = value1 Mod value2
            Loop

            Return value2
        End Function

        ''' <summary>
        ''' Refreshes only the mixed display; Edit calls CalculateSolution afterwards to refresh the
        ''' improper side.
        ''' </summary>
        Public Sub UpdateValues(mixedNumber As Fraction)
            If mixedNumber Is Nothing Then
                Throw New ArgumentNullException("mixed number")
            End If

            Dim mixedNumerator = mixedNumber.Numerator
            Dim mixedDenominator = mixedNumber.Denominator

            ' As in the constructor, a mixed-number answer shows its fraction part reduced.
            If Not m_valueSet.MixedToImproper AndAlso m_answersInLowestTerms Then
                Dim m_gcd As Integer = GCD(mixedNumerator, mixedDenominator)
                mixedNumerator \= m_gcd
                mixedDenominator \= m_gcd
            End If

            MixedNumberDisplay.SetValues(mixedNumerator, mixedDenominator, mixedNumber.CardinalNumber)

        End Sub

        ''' <summary>
        ''' Child sizes are computed first, because the width and height below are built from them.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            MixedNumberDisplay.CalculateDimensions()
            ImproperFractionDisplay.CalculateDimensions()
            For Each label In m_labels
                label.CalculateDimensions()
            Next
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub

        Private Sub CalculateInnerWidthHorizontal()
            Dim calculatedWidth As Integer
            calculatedWidth += MixedNumberDisplay.Width
            ' These 2-unit gaps match the gaps SetLocationLeft leaves around the equals label.
            calculatedWidth += 2
            calculatedWidth += m_labels("equals").Width
            calculatedWidth += 2
            calculatedWidth += ImproperFractionDisplay.Width

            Me.InnerWidth = calculatedWidth
            Me.OuterWidth = calculatedWidth + Me.ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeightHorizontal()
            ' Height comes from the mixed display alone, which SetLocationTop also uses to centre
            ' the equals label.
            Me.InnerHeight = MixedNumberDisplay.Height
        End Sub

        ''' <summary>
        ''' The base class places the exercise number; the parts start 2 units after its numbering
        ''' area.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            Dim incrementedLeft As Integer = left

            ' Position the exercise number
            incrementedLeft += MyBase.ExerciseNumberingAreaWidth
            incrementedLeft += 2

            ' The question side goes on the left and the answer side after the equals sign, so the
            ' order swaps with the direction.
            If m_valueSet.MixedToImproper Then
                SetLocationLeftMixedToImproper(incrementedLeft, columnWidth)
            Else
                SetLocationLeftImproperToMixed(incrementedLeft, columnWidth)
            End If
        End Sub

        Private Sub SetLocationLeftMixedToImproper(incrementedLeft As Integer, columnWidth As Integer)

            MixedNumberDisplay.SetHorizontalLeft(incrementedLeft)
            incrementedLeft += (MixedNumberDisplay.Width + 2)

            m_labels("equals").Left = incrementedLeft
            incrementedLeft += m_labels("equals").Width + 2

            ImproperFractionDisplay.SetHorizontalLeft(incrementedLeft)

            ' The answer line runs from the answer's left edge to the right end of the column,
            ' Me.Left + columnWidth.
            m_lines("answerLine").X1 = incrementedLeft
            m_lines("answerLine").X2 = Me.Left + columnWidth
        End Sub

        Private Sub SetLocationLeftImproperToMixed(incrementedLeft As Integer, columnWidth As Integer)

            ImproperFractionDisplay.SetHorizontalLeft(incrementedLeft)
            incrementedLeft += (ImproperFractionDisplay.Width + 2)

            m_labels("equals").Left = incrementedLeft
            incrementedLeft += m_labels("equals").Width + 2

            MixedNumberDisplay.SetHorizontalLeft(incrementedLeft)

            m_lines("answerLine").X1 = incrementedLeft
            m_lines("answerLine").X2 = Me.Left + columnWidth
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            MixedNumberDisplay.SetLocationTop(top)
            ImproperFractionDisplay.SetLocationTop(top)
            ' Centres the equals label on the mixed display, e.g. top 100, display height 40,
            ' label height 16 gives 100 + 20 - 8 = 112.
            Dim newTop = top + MixedNumberDisplay.Height \ 2 - m_labels("equals").Height \ 2
            m_labels("equals").Top = newTop
            ' One unit below the improper display in both directions, even when the mixed number
            ' is the answer.
            m_lines("answerLine").Y1 = ImproperFractionDisplay.Top + ImproperFractionDisplay.Height + 1
            m_lines("answerLine").Y2 = ImproperFractionDisplay.Top + ImproperFractionDisplay.Height + 1
        End Sub

        ''' <summary>
        ''' Shifts every part by the same amount, leaving spacing from SetLocationLeft unchanged.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            MixedNumberDisplay.AdjustLocationLeft(leftAdjustment)
            ImproperFractionDisplay.AdjustLocationLeft(leftAdjustment)

            For Each label In m_labels
                label.Left += leftAdjustment
            Next

            For Each line In m_lines
                line.X1 += leftAdjustment
                line.X2 += leftAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft, moving both ends of each line.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            MixedNumberDisplay.AdjustLocationTop(topAdjustment)
            ImproperFractionDisplay.AdjustLocationTop(topAdjustment)

            For Each label In m_labels
                label.Top += topAdjustment
            Next

            For Each line In m_lines
                line.Y1 += topAdjustment
                line.Y2 += topAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Larger of the two whole-number part widths; the improper display's whole part holds
        ''' cardinal 0 after CalculateSolution.
        ''' </summary>
        Public Function AcquireMaxWholeNumberWidth() As Integer
            Dim mixedWholeNumberWidth = MixedNumberDisplay.CardinalNumber.Width
            Dim improperWholeNumberWidth As Integer = ImproperFractionDisplay.CardinalNumber.Width

            Return If(mixedWholeNumberWidth > improperWholeNumberWidth, mixedWholeNumberWidth, improperWholeNumberWidth)
        End Function

        ''' <summary>
        ''' Larger of the two fraction widths, found by the same comparison with the operands
        ''' reversed.
        ''' </summary>
        Public Function AcquireMaxFractionWidth() As Integer
            Dim mixedFractionWidth = MixedNumberDisplay.MaxFractionWidth()
            Dim improperFractionWidth As Integer = ImproperFractionDisplay.MaxFractionWidth()

            Return If(mixedFractionWidth < improperFractionWidth, improperFractionWidth, mixedFractionWidth)
        End Function

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            'This exercise does not have a label associated with the answer line directly.
            Return 0
        End Function

        ''' <summary>
        ''' Applies visibility, colour, dash style and width to the answer line only; the equals
        ''' label is untouched.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
            m_lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
            m_lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
            m_lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            ' Only the answer side takes the key colour, as in RefreshStructureFormat.
            If m_valueSet.MixedToImproper Then
                ImproperFractionDisplay.SetColor(keyColor)
            Else
                MixedNumberDisplay.SetColor(keyColor)
            End If
        End Sub

        ''' <summary>
        ''' Offsets and zoom pass unchanged to every part, so the layout positions set earlier stay
        ''' in model units.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            ' Draw exercise number
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            If m_valueSet.MixedToImproper Then
                'Draw mixed number first
                MixedNumberDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

                ' On a question sheet the answer side is left blank, and the answer line below it
                ' is still drawn.
                If drawKey Then
                    ' Draw Improper fraction
                    ImproperFractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                'Draw improper fraction first
                ImproperFractionDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                If drawKey Then
                    ' Draw mixed number
                    MixedNumberDisplay.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            End If

            ' Draw labels
            For Each label In m_labels
                ' Labels and lines are drawn on both question and key sheets; only
                ' SetAnswerLineOptions hides the answer line.
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            ' Draw lines
            For Each line In m_lines
                line.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End Sub

        ''' <summary>
        ''' Returns the text of the answer side, as filled by CalculateSolution or UpdateValues,
        ''' including any reduction.
        ''' </summary>
        Public Overrides Function AcquireFormattedSolution() As String
            If m_valueSet.MixedToImproper Then
                'Return the improper fraction
                Return ImproperFractionDisplay.ToString()
            Else
                'Return the mixed number
                Return MixedNumberDisplay.ToString()
            End If
        End Function

        ''' <summary>
        ''' A Nothing writer is returned as is. Otherwise only the mixed number goes inside the
        ''' "exercise" element; direction and lowest-terms flag are not written here.
        ''' </summary>
        Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                writer.WriteStartElement("exercise")

                writer = MixedNumber.WriteXml(writer)

                writer.WriteEndElement()
            End If

            Return writer
        End Function

        ''' <summary>
        ''' The Using block disposes the editor on both return paths; a cancelled dialog leaves
        ''' every value unchanged.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Using editor As MixedToImproperEditor = New MixedToImproperEditor
            editor.GroupBox1.Text = ExerciseNumber.Text
            editor.Setup(MixedNumber)

            Dim result As DialogResult = editor.ShowDialog

            If result = System.Windows.Forms.DialogResult.OK Then
                ' The edited value replaces MixedNumber in both the exercise and its value set
                ' before either display is refreshed.
                MixedNumber = editor.AcquireEditedValues()
                ' The value set takes the edit too, since the set saves and rebuilds from it.
                m_valueSet.MixedNumber = MixedNumber
                ' The mixed display goes first, then CalculateSolution rebuilds the improper side
                ' from the new MixedNumber.
                UpdateValues(MixedNumber)
                CalculateSolution()
                Return True
            End If
            Return False 'if canceled, don't do anything.
            End Using
        End Function

        ''' <summary>
        ''' MemberwiseClone shares every reference, so the value set, values, displays, labels, lines
        ''' and number label are replaced with copies so that laying out or editing the copy leaves
        ''' the original as it is.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim freshMixedToImproperExercise = CType(MemberwiseClone(), MixedToImproperExercise)

            ' m_answersInLowestTerms is a Boolean, so MemberwiseClone already gives the copy its
            ' own value.
            freshMixedToImproperExercise.m_valueSet = CType(m_valueSet.Clone(), MixedToImproperValueSet)
            freshMixedToImproperExercise.MixedNumber = DirectCast(MixedNumber.Clone(), Fraction)
            freshMixedToImproperExercise.MixedNumberDisplay = DirectCast(MixedNumberDisplay.Clone(), XFractionLabel)
            freshMixedToImproperExercise.ImproperFractionDisplay = DirectCast(ImproperFractionDisplay.Clone(), XFractionLabel)

            freshMixedToImproperExercise.m_labels = CType(m_labels.Clone(), XLabelCollection)
            freshMixedToImproperExercise.m_lines = CType(m_lines.Clone(), XLineCollection)
            freshMixedToImproperExercise.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

            Return freshMixedToImproperExercise
        End Function
    End Class
End Namespace
