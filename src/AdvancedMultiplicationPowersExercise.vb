' Builds, lays out, saves and lets the user edit one multiplication exercise whose numbers come
' from a NumberGroup. CalculateSolution multiplies the first two numbers into the group's
' Solution. The display path runs in order: CreateStructure makes keyed labels and lines for the
' chosen orientation, RefreshStructureFormat fills their text and measures them,
' CalculateDimensions sums those sizes into InnerWidth and InnerHeight, and SetLocationLeft and
' SetLocationTop place everything from those totals. Edit writes the user's values back into the
' numbers and recomputes the solution.
Imports System.ComponentModel
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Xml

Public Class AdvancedMultiplicationPowersExercise
    Inherits AdvancedOperationsExercise

    Public Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New(numberGroup)
    End Sub

    ''' <summary>
    ''' Only Numbers(0) and Numbers(1) are used, and the solution takes its currency flag from the
    ''' first. Decimal places are counted from the product itself rather than added up from the
    ''' operands.
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        Dim mplicand As Number = NumberGroup.Numbers(0)
        Dim mplier As Number = NumberGroup.Numbers(1)
        NumberGroup.Solution.DecimalValue = mplicand.DecimalValue * mplier.DecimalValue
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
        NumberGroup.Solution.DecimalPadding = False
        NumberGroup.Solution.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
        NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Sub CreateStructure(ByVal newOrientation As OrientationEnumeration)
        ' Clearing first lets a re-orientation rebuild from scratch; the later layout steps look
        ' labels up by key and assume exactly one set exists.
        Orientation = newOrientation
        Labels.Clear()
        Lines.Clear()
        If Orientation = OrientationEnumeration.Vertical Then
            CreateNewStructureVertical()
        Else
            CreateNewStructureHorizontal()
        End If
    End Sub

    Private Sub CreateNewStructureVertical()
        Dim newLabel As XLabel
        Dim newLine As XLine
        Dim x As Integer

        ' Number labels go in the same order as NumberGroup.Numbers, because
        ' RefreshStructureFormat assigns their text positionally. Vertical mode has a single
        ' operand label, whatever the count of numbers.
        For x = 0 To NumberGroup.Numbers.Count - 1
            newLabel = New XLabel
            newLabel.Alignment = StringAlignment.Far
            Labels.Add(newLabel, "number")
        Next x

        newLabel = New XLabel
        newLabel.Alignment = StringAlignment.Far
        Labels.Add(newLabel, "answer")

        newLabel = New XLabel
        Labels.Add(newLabel, "operand")

        newLine = New XLine
        Lines.Add(newLine, "divider")

        newLine = New XLine
        Lines.Add(newLine, "answerLine")
    End Sub

    Private Sub CreateNewStructureHorizontal()
        Dim newLabel As XLabel
        Dim newLine As XLine
        Dim x As Integer

        ' Produces the sequence number, operand, number, …, equals, answer. The horizontal width
        ' and placement code walk Labels in this same insertion order.
        For x = 0 To NumberGroup.Numbers.Count - 1
            newLabel = New XLabel
            newLabel.Alignment = StringAlignment.Far
            Labels.Add(newLabel, "number")
            If x = NumberGroup.Numbers.Count - 1 Then
                newLabel = New XLabel
                newLabel.Alignment = StringAlignment.Far
                Labels.Add(newLabel, "equals")
            Else
                newLabel = New XLabel
                newLabel.Alignment = StringAlignment.Far
                Labels.Add(newLabel, "operand")
            End If
        Next x

        newLabel = New XLabel
        newLabel.Alignment = StringAlignment.Far
        Labels.Add(newLabel, "answer")

        newLine = New XLine
        Lines.Add(newLine, "answerLine")
    End Sub

    Public Overrides Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        Dim num As Integer
        Dim currentLabel As XLabel
        Dim currentLine As XLine

        ' num advances only on number labels, so the k-th number label gets Numbers(k). The answer
        ' takes keyColor, which ApplyKeyColorChange can later change on its own.
        For Each currentLabel In Labels
            Select Case currentLabel.Key
                Case "number"
                    currentLabel.Text = NumberGroup.Numbers(num).FormattedValue
                    num += 1
                    currentLabel.Font = font
                    ' Each label is measured here, so widths and heights are valid for
                    ' CalculateDimensions only after this method has run.
                    currentLabel.CalculateDimensions()
                    currentLabel.Color = color
                Case "operand"
                    currentLabel.Text = My.Resources.SymbolMultiplication
                    currentLabel.Font = font
                    currentLabel.Color = color
                    currentLabel.CalculateDimensions()
                Case "equals"
                    currentLabel.Text = My.Resources.SymbolEquivalent
                    currentLabel.Font = font
                    currentLabel.Color = color
                    currentLabel.CalculateDimensions()
                Case "answer"
                    currentLabel.Text = NumberGroup.Solution.FormattedValue
                    currentLabel.Font = font
                    currentLabel.Color = keyColor
                    currentLabel.CalculateDimensions()
            End Select
        Next currentLabel
        ' Line colours are set here, but line positions are set by the SetLocation methods.
        For Each currentLine In Lines
            currentLine.Color = color
        Next currentLine
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        Labels("answer").Color = keyColor
    End Sub

    Public Overrides Sub CalculateDimensions()
        If Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    ''' <summary>
    ''' Every number after the first is drawn CurrencyAlignmentFactor further left (see
    ''' SetLocationLeftVertical), so the width must leave room for that shift. Example with factor
    ''' 5: first width 40 gives left=40; a second width 38 is more than 35, so left becomes 43.
    ''' </summary>
    Private Sub CalculateInnerWidthVertical()
        Dim index As Integer = 0
        Dim left As Integer = 0

        'get left alignment for currency
        For Each label As XLabel In Labels
            If label.Key = "number" Then
                If index = 0 Then
                    left = label.Width
                Else
                    If label.Width > left - CurrencyAlignmentFactor Then left = label.Width + CurrencyAlignmentFactor
                End If
                index += 1
            End If
        Next label

        'get inner width
        For x As Integer = 0 To Labels.Count - 1
            If Labels(x).Key = "number" Then
                If Labels(x).Width > left Then left = Labels(x).Width
            End If
        Next x

        ' The operand sits in its own column to the left of the numbers.
        left = left + Labels("operand").Width
        InnerWidth = left
        OuterWidth = left + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = 0

        ' Adds 2 pixels of gap per label, the same step SetLocationLeftHorizontal uses to advance.
        ' The total therefore matches the placed row.
        For x As Integer = 0 To Labels.Count - 1
            width += Labels(x).Width
            width = width + 2
        Next x

        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim height As Integer = 0

        For x As Integer = 0 To Labels.Count - 1
            If Labels(x).Key = "number" Then
                height = height + Labels(x).Height
            End If
        Next x

        ' The 2 matches the gap SetLocationTopVertical leaves above the answer. The answer line's
        ' Width (its stroke thickness) is added so the line drawn under the answer fits inside the
        ' height.
        height = height + Labels("answer").Height + 2
        height = height + Lines("answerLine").Width
        InnerHeight = height
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0

        ' All labels share one row, so the answer height stands in for the whole row.
        height = Labels("answer").Height
        InnerHeight = height
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationLeftVertical(left)
        Else
            SetLocationLeftHorizontal(left, columnWidth)
        End If
    End Sub

    Private Sub SetLocationLeftVertical(ByVal left As Integer)
        ' All positions are measured from the column left plus the numbering area. Numbers and
        ' answer are right-aligned to InnerWidth, so CalculateDimensions must have run first.
        Labels("operand").Left = left + ExerciseNumberingAreaWidth
        Labels("answer").Left = left + ExerciseNumberingAreaWidth + InnerWidth - Labels("answer").Width

        Dim myLabel As XLabel
        Dim numLabelCount As Integer

        For Each myLabel In Labels
            If myLabel.Key = "number" Then
                ' The first number is flush right. Later numbers are shifted left by
                ' CurrencyAlignmentFactor, which CalculateInnerWidthVertical reserved.
                If numLabelCount = 0 Then
                    myLabel.Left = left + ExerciseNumberingAreaWidth + InnerWidth - myLabel.Width
                Else
                    myLabel.Left = left + ExerciseNumberingAreaWidth + InnerWidth - myLabel.Width - CurrencyAlignmentFactor
                End If
                numLabelCount += 1
            End If
        Next myLabel

        Lines("divider").X1 = left + ExerciseNumberingAreaWidth
        Lines("divider").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
        Lines("answerLine").X1 = left + ExerciseNumberingAreaWidth
        Lines("answerLine").X2 = left + ExerciseNumberingAreaWidth + InnerWidth
    End Sub

    Private Sub SetLocationLeftHorizontal(ByVal left As Integer, ByVal columnwidth As Integer)
        Dim myLabel As XLabel
        Dim currentLeft As Integer

        ' Labels are laid left to right in creation order with a 2-pixel gap.
        currentLeft = left + ExerciseNumberingAreaWidth
        For Each myLabel In Labels
            myLabel.Left = currentLeft
            currentLeft = currentLeft + myLabel.Width + 2
        Next myLabel

        Lines("answerLine").X1 = Labels("answer").Left
        ' The line under the answer runs from the answer's left edge to the right edge of the
        ' column, not just under the answer text.
        Lines("answerLine").X2 = left + columnwidth
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        If Orientation = OrientationEnumeration.Vertical Then
            SetLocationTopVertical()
        Else
            SetLocationTopHorizontal()
        End If
    End Sub

    Private Sub SetLocationTopVertical()
        Dim currentLabel As XLabel
        ' The numbers stack downward from Top. smallestLabelTop ends up as the top of the last
        ' number, so the operand sits beside the bottom number. This relies on number labels being
        ' added before the operand.
        Dim calcLabelTop As Integer = Top
        Dim smallestLabelTop As Integer = 0

        'set top to exercise top
        For Each currentLabel In Labels
            Select Case currentLabel.Key
                Case "number"
                    currentLabel.Top = calcLabelTop
                    smallestLabelTop = calcLabelTop
                    calcLabelTop += currentLabel.Height
                Case "operand"
                    currentLabel.Top = smallestLabelTop
                Case "answer"
                    currentLabel.Top = calcLabelTop + 2
            End Select
        Next currentLabel

        'set dividing line
        Lines("divider").Y1 = Labels("answer").Top - 1
        Lines("divider").Y2 = Labels("answer").Top - 1

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    Private Sub SetLocationTopHorizontal()
        Dim myLabel As XLabel

        'set top to exercise top
        For Each myLabel In Labels
            myLabel.Top = Top
        Next myLabel

        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub

    ''' <summary>
    ''' The first number is saved from GeneratedValue and the second from ModifiedValue, each with
    ''' its decimal places in invariant culture. A null writer is returned without writing.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If Not writer Is Nothing Then
            Dim encodedValue As String = String.Empty
            Dim decimalPlaces As String = String.Empty

            writer.WriteStartElement("exercise")

            'first number
            writer.WriteStartElement("number")
            encodedValue = NumberGroup.Numbers(0).GeneratedValue.ToString(CultureInfo.InvariantCulture)
            decimalPlaces = NumberGroup.Numbers(0).DecimalPlaces.ToString(CultureInfo.InvariantCulture)
            writer.WriteAttributeString("value", encodedValue)
            writer.WriteAttributeString("decimalPlaces", decimalPlaces)
            writer.WriteEndElement()

            'second number
            writer.WriteStartElement("number")
            encodedValue = NumberGroup.Numbers(1).ModifiedValue.ToString(CultureInfo.InvariantCulture)
            decimalPlaces = NumberGroup.Numbers(1).DecimalPlaces.ToString(CultureInfo.InvariantCulture)
            writer.WriteAttributeString("value", encodedValue)
            writer.WriteAttributeString("decimalPlaces", decimalPlaces)
            writer.WriteEndElement()

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Overrides Function Edit() As Boolean

        ' One text box is filled per number by index, so the editor's TextBoxArray must have at
        ' least as many boxes as NumberGroup.Numbers.
        Dim editor As New AdvancedMultiplicationEditor

        editor.GroupBox1.Text = ExerciseNumber.Text

        Dim num As Number
        Dim x As Integer
        For Each num In NumberGroup.Numbers
            editor.TextBoxArray(x).Text = num.DecimalValue
            editor.TextBoxArray(x).Enabled = True
            x += 1
        Next num

        Dim editorResult As DialogResult = editor.ShowDialog()
        If editorResult = DialogResult.OK Then
            Dim newNum As Decimal

            x = 0
            For Each num In NumberGroup.Numbers
                If Not editor.TextBoxArray(x).Text = String.Empty Then
                    ' The text is converted to Decimal by VB's implicit conversion, so text that
                    ' does not parse raises an exception here.
                    newNum = editor.TextBoxArray(x).Text
                    num.DecimalPlaces = Utilities.GetNumberOfDecimalPlaces(newNum)
                    ' Currency values are normalised to two decimal places. For example, if 12.5
                    ' is counted as 1 place it becomes 125, and a whole 12 becomes 1200. More than
                    ' 2 places are rounded half away from zero.
                    If num.Currency Then
                        If num.DecimalPlaces = 1 Then newNum = newNum * 10
                        If num.DecimalPlaces = 0 Then newNum = newNum * 100
                        If num.DecimalPlaces > 2 Then newNum = Decimal.Round(newNum, 2, MidpointRounding.AwayFromZero)
                        num.DecimalPlaces = 2
                    End If
                    num.GeneratedValue = Utilities.RemoveDecimals(newNum)
                Else
                    ' An empty box zeroes the number, and ModifiedValue is then reset to match
                    ' GeneratedValue in both cases.
                    num.GeneratedValue = 0
                End If
                num.ModifiedValue = num.GeneratedValue
                num.SetDecimalFormatting()
                x += 1
            Next num

            ' The solution is recomputed only after OK; Cancel leaves the numbers untouched.
            Me.CalculateSolution()
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function Clone() As Object
        ' Makes a shallow copy, then passes it to the Clone overload that takes an instance, and
        ' returns that result.
        Dim clonedItem As AdvancedMultiplicationPowersExercise = MemberwiseClone()
        clonedItem = Clone(clonedItem)

        Return clonedItem
    End Function

End Class
