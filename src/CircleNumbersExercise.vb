' Lays out and draws an exercise whose answers are marked by circling some numbers in a list, and
' holds those numbers with the rule that picks them. CircleNumbersValueSet stores the numbers, the
' task and the format settings, and CalculateSolution fills SelectedNumbers from them. The
' exercise builds one label and one underline per number in CreateStructure, then sets text, font
' and circles in RefreshStructureFormat, measures in CalculateDimensions, and places items with
' SetLocationLeft and SetLocationTop. The order matters because each step reads sizes or positions
' that the one before it set. The numbers form either a vertical column aligned to the right or a
' horizontal row, in which an optional mode gives every label one fixed width and underlines it.
Imports ZallaLor.MathResourceStudio6.Components
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections

Public Class CircleNumbersExercise
    Inherits Items.Exercise

#Region " Variables "
    ''' <summary>
    ''' One label per number, each added under the key "numbers" and in the same order as
    ''' m_valueSet.Numbers; RefreshStructureFormat depends on that order to pair texts with numbers.
    ''' </summary>
    Private m_labels As New XLabelCollection
    ''' <summary>
    ''' Runs parallel to m_labels, so line i underlines label i, and the layout methods index it
    ''' with the label counter.
    ''' </summary>
    Private m_numberLines As New XLineCollection
    Private m_valueSet As New CircleNumbersValueSet
    ''' <summary>
    ''' Gap added after every label in the horizontal row, including the last one, so it counts
    ''' toward InnerWidth.
    ''' </summary>
    Private m_horizontalSpacing As Integer = 8
    ''' <summary>
    ''' Set in RefreshStructureFormat; read by the horizontal width calculation and by Draw.
    ''' </summary>
    Private m_enhanceHorizontalReadibility As Boolean
#End Region

#Region "Properties"
    ''' <summary>
    ''' Fixed width given to every label, used only when the layout is horizontal and enhanced
    ''' readability is on.
    ''' </summary>
    Public Property HorizontalLabelWidth As Integer
#End Region

#Region " Methods "
    Public Sub New(valueSet As CircleNumbersValueSet)
        ' Keeps the caller's value set object itself, so later changes through either reference
        ' are seen by both.
        m_valueSet = valueSet
    End Sub

    Public Overrides Sub CreateStructure()
        m_labels.Clear()
        m_numberLines.Clear()

        ' Labels and lines are added in pairs, one per number, which keeps the two collections the
        ' same length.
        For i As Integer = 0 To m_valueSet.Numbers.Count - 1
            Dim xLabel As New XLabel
            xLabel.Alignment = StringAlignment.Center
            m_labels.Add(xLabel, "numbers")
            Dim xLine As New XLine
            m_numberLines.Add(xLine)

        Next i
    End Sub

    ''' <summary>
    ''' Must run after CreateStructure and before CalculateDimensions, since it sets the text and
    ''' font that give each label its size.
    ''' </summary>
    Public Sub RefreshStructureFormat(
            font As Font,
            color As Color,
            keyColor As Color,
            orientation As OrientationEnumeration,
            enhanceHorizontalReadibility As Boolean)
        Me.Orientation = orientation
        m_enhanceHorizontalReadibility = enhanceHorizontalReadibility

        Dim i As Integer
        For Each label As XLabel In m_labels
            If label.Key = "numbers" Then
                If m_valueSet.Grouping = CircleNumbersGroupingEnumeration.Mixed Then
                    ' Mixed grouping formats each number on its own terms; otherwise every number
                    ' gets DecimalPlaces places with a leading zero, e.g. 1.5 with 2 places
                    ' becomes "1.50".
                    label.Text = NumberToCurrentCultureFormat(m_valueSet.Numbers(i))
                Else
                    label.Text = FormatNumber(m_valueSet.Numbers(i), m_valueSet.DecimalPlaces, True)
                End If
                label.DrawAnswerCircle = False
                ' A label is circled when its number equals any selected value, so duplicates are
                ' all circled: with Numbers 3, 1, 1 and task Smallest, SelectedNumbers is {1} and
                ' both 1s get circles.
                For i2 As Integer = 0 To m_valueSet.SelectedNumbers.Count - 1
                    If m_valueSet.Numbers(i) = m_valueSet.SelectedNumbers(i2) Then
                        label.DrawAnswerCircle = True
                    End If
                Next
                label.Font = font
                label.Color = color
                label.KeyColor = keyColor
                label.CalculateDimensions()
                i += 1
            End If
        Next

        For Each xLine As XLine In m_numberLines
            xLine.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Needs label sizes from RefreshStructureFormat, and sets InnerWidth, which SetLocationLeft
    ''' later reads in the vertical layout.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        If Me.Orientation = OrientationEnumeration.Vertical Then
            CalculateInnerWidthVertical()
            CalculateInnerHeightVertical()
        Else
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End If
    End Sub

    Private Sub CalculateInnerWidthVertical()
        Dim maxWidth As Integer
        For Each label As XLabel In m_labels
            If label.Width > maxWidth Then
                maxWidth = label.Width
            End If
        Next

        Me.InnerWidth = maxWidth
        ' OuterWidth adds room for the exercise number to the left of the labels.
        Me.OuterWidth = maxWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightVertical()
        Dim totalHeight As Integer
        For Each label As XLabel In m_labels
            totalHeight += label.Height
        Next

        Me.InnerHeight = totalHeight
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim totalWidth As Integer
        ' In enhanced mode each label's measured width is replaced by HorizontalLabelWidth and its
        ' text is aligned right, so digits line up across rows. With 3 labels, a width of 40 and
        ' spacing of 8, InnerWidth is 3 × (40 + 8) = 144.
        If m_enhanceHorizontalReadibility Then
            For Each label As XLabel In m_labels
                label.Width = Me.HorizontalLabelWidth
                label.Alignment = StringAlignment.Far
                totalWidth += label.Width
                totalWidth += m_horizontalSpacing
            Next
        Else
            For Each label As XLabel In m_labels
                totalWidth += label.Width
                totalWidth += m_horizontalSpacing
            Next
        End If

        Me.InnerWidth = totalWidth
        Me.OuterWidth = totalWidth + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Only the first label is measured, so all labels are taken to share one height. With
        ' no labels the height is 0.
        If m_labels.Count > 0 Then
            Me.InnerHeight = m_labels(0).Height
        Else
            Me.InnerHeight = 0
        End If
    End Sub

    ''' <summary>
    ''' No separate answer label is used, because answers appear as circles on the number labels.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Scans every label for the largest current width and gives 0 when there are none.
    ''' </summary>
    Public Function GetGreatestLabelWidth() As Integer
        Dim greatestWidth As Integer
        Dim currentWidth As Integer
        For Each label As XLabel In m_labels
            currentWidth = label.Width
            If currentWidth > greatestWidth Then
                greatestWidth = currentWidth
            End If
        Next

        Return greatestWidth
    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim currentLeft As Integer
        If Me.Orientation = OrientationEnumeration.Vertical Then
            For Each label As XLabel In m_labels
                ' Aligns each label right within InnerWidth: with InnerWidth 50 and a label 30
                ' wide, the label starts 20 in from the left of the number column.
                label.Left = left + ExerciseNumberingAreaWidth + Me.InnerWidth - label.Width
            Next
        Else
            ' Labels follow one another left to right, each followed by m_horizontalSpacing. Each
            ' underline is inset by 2 on both sides, so a label at 100 that is 40 wide gets a line
            ' from 102 to 138.
            currentLeft = left + ExerciseNumberingAreaWidth
            Dim i As Integer = 0
            For Each label As XLabel In m_labels
                label.Left = currentLeft
                currentLeft = label.Left + label.Width + m_horizontalSpacing
                m_numberLines(i).X1 = label.Left + 2
                m_numberLines(i).X2 = label.Left + label.Width - 2
                i += 1
            Next
        End If
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        Dim currentTop As Integer
        If Me.Orientation = OrientationEnumeration.Vertical Then
            currentTop = top
            For Each label As XLabel In m_labels
                label.Top = currentTop
                ' Labels stack downward, each starting where the previous label's height ends.
                currentTop = currentTop + label.Height
            Next
        Else
            Dim i As Integer = 0
            For Each label As XLabel In m_labels
                label.Top = top
                ' Both ends of a line sit at the label's bottom edge, which makes a horizontal
                ' underline.
                m_numberLines(i).Y1 = top + label.Height
                m_numberLines(i).Y2 = top + label.Height
                i += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Changes only the key color, leaving positions and sizes unchanged, so no new layout is
    ''' needed.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        For Each label As XLabel In m_labels
            label.KeyColor = keyColor
        Next
    End Sub

    Public Overrides Function Edit() As Boolean
        Dim form As New ZallaLor.MathResourceStudio6.OrderingNumbersEditor()
        form.GroupBox1.Text = Me.ExerciseNumber.Text

        For i As Integer = 0 To m_valueSet.Numbers.Count - 1
            ' Fills one text box per current number and enables it; boxes left untouched keep
            ' their dialog defaults.
            form.TextBoxArray(i).Text = CStr(m_valueSet.Numbers(i))
            form.TextBoxArray(i).Enabled = True
        Next

        Dim result As DialogResult = form.ShowDialog
        If result = DialogResult.OK Then
            ' Numbers are rebuilt from the boxes in order, and empty boxes are skipped, so
            ' clearing a box removes that number from the list.
            m_valueSet.Numbers.Clear()
            Dim number As Decimal
            For i As Integer = 0 To form.TextBoxArray.Length - 1
                If form.TextBoxArray(i).Text <> String.Empty Then
                    number = CDec(form.TextBoxArray(i).Text)
                    m_valueSet.Numbers.Add(number)
                    ' Matched grouping shows every number to DecimalPlaces, so they grow to the places
                    ' of a typed number instead of rounding it.
                    m_valueSet.DecimalPlaces = Math.Max(m_valueSet.DecimalPlaces, GetNumberOfDecimalPlaces(number))
                End If
            Next

            ' The labels and underlines are rebuilt for the new count of numbers.
            m_valueSet.CalculateSolution()
            ' CreateStructure only creates empty labels, so the caller still has to run
            ' RefreshStructureFormat and the layout steps before drawing.
            CreateStructure()
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        ' Returns an empty string because the solution is shown by the circles, not as text.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Shifts labels and lines that SetLocationLeft has already placed by a delta, without
    ''' measuring again.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        For Each label As XLabel In m_labels
            label.Left = label.Left + leftAdjustment
        Next

        For Each line As XLine In m_numberLines
            line.X1 = line.X1 + leftAdjustment
            line.X2 = line.X2 + leftAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Moves labels and underlines down by the same delta so they keep their positions relative to
    ''' each other.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        For Each label As XLabel In m_labels
            label.Top = label.Top + topAdjustment
        Next

        For Each line As XLine In m_numberLines
            line.Y1 = line.Y1 + topAdjustment
            line.Y2 = line.Y2 + topAdjustment
        Next
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the references as well, so each collection and the exercise
        ' number label is replaced to give the clone its own.
        Dim clonedExercise As CircleNumbersExercise = CType(MemberwiseClone(), CircleNumbersExercise)
        ' The value set's Clone copies Numbers and SelectedNumbers into new collections, so the
        ' clone and the original do not share them.
        clonedExercise.m_valueSet = CType(m_valueSet.Clone(), CircleNumbersValueSet)
        clonedExercise.m_labels = CType(m_labels.Clone, XLabelCollection)
        clonedExercise.m_numberLines = CType(m_numberLines.Clone, XLineCollection)
        clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return clonedExercise
    End Function

    Public Overrides Sub Draw(
            graphics As System.Drawing.Graphics,
            offsetLeft As Integer,
            offsetTop As Integer,
            zoom As Single,
            myStringFormat As System.Drawing.StringFormat,
            drawKey As Boolean,
            toPrinter As Boolean)

        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each label As XLabel In m_labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        ' Underlines are placed in both horizontal modes but drawn only when enhanced readability
        ' is on.
        If Me.Orientation = OrientationEnumeration.Horizontal AndAlso m_enhanceHorizontalReadibility Then
            For Each xLine As XLine In m_numberLines
                xLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            Next
        End If
    End Sub

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
#End Region
End Class

''' <summary>
''' Holds all information pertaining to the values of a CircleNumbersExercise.
''' </summary>
Public Class CircleNumbersValueSet
    Implements ICloneable

#Region "Variables"
    Private _numbers As New TCollection(Of Decimal)
    Private _selectedNumbers As New TCollection(Of Decimal)
#End Region

#Region "Properties"
    Public ReadOnly Property Numbers As TCollection(Of Decimal)
        Get
            Return _numbers
        End Get
    End Property

    Public ReadOnly Property SelectedNumbers As TCollection(Of Decimal)
        Get
            Return _selectedNumbers
        End Get
    End Property

    Public Property DecimalPlaces As Integer

    Public Property Grouping As CircleNumbersGroupingEnumeration

    Public Property Task As CircleNumbersEnumeration

    Public Property SmallestNumber As Decimal

    Public Property BiggestNumber As Decimal
#End Region

#Region " Methods "
    ''' <summary>
    ''' Clears the previous answer and sets the bounds before picking new values according to Task;
    ''' tasks not listed leave SelectedNumbers empty.
    ''' </summary>
    Public Sub CalculateSolution()
        SelectedNumbers.Clear()
        SmallestNumber = -99999999
        BiggestNumber = -99999999
        Dim number As Decimal
        Select Case Task
            Case CircleNumbersEnumeration.Smallest
                Dim smallestValue As Decimal = 9999999
                For i As Integer = 0 To Numbers.Count - 1
                    number = Numbers(i)
                    ' Using <= lets a later equal value replace an earlier one; since they are
                    ' equal, the result is the same value.
                    If number <= smallestValue Then
                        smallestValue = number
                    End If
                Next
                SelectedNumbers.Add(smallestValue)
            Case CircleNumbersEnumeration.Biggest
                Dim biggestValue As Decimal = -9999999
                For i As Integer = 0 To Numbers.Count - 1
                    number = Numbers(i)
                    If number >= biggestValue Then
                        biggestValue = number
                    End If
                Next
                SelectedNumbers.Add(biggestValue)
            ' Adds the smallest value first and the biggest second, so with all numbers equal the
            ' same value appears twice.
            Case CircleNumbersEnumeration.SmallestBiggest
                Dim smallestValue As Decimal = 9999999
                For i As Integer = 0 To Numbers.Count - 1
                    number = Numbers(i)
                    If number <= smallestValue Then
                        smallestValue = number
                    End If
                Next
                SelectedNumbers.Add(smallestValue)

                Dim biggestValue As Decimal = -9999999
                For i As Integer = 0 To Numbers.Count - 1
                    number = Numbers(i)
                    If number >= biggestValue Then
                        biggestValue = number
                    End If
                Next
                SelectedNumbers.Add(biggestValue)
            Case CircleNumbersEnumeration.Odd
                For i As Integer = 0 To Numbers.Count - 1
                    ' Odd and Even keep every matching number in list order, duplicates included,
                    ' so 2, 3, 2 with Even gives {2, 2}.
                    If Not MyMath.IsEven(Numbers(i)) Then
                        SelectedNumbers.Add(Numbers(i))
                    End If
                Next
            Case CircleNumbersEnumeration.Even
                For i As Integer = 0 To Numbers.Count - 1
                    If MyMath.IsEven(Numbers(i)) Then
                        SelectedNumbers.Add(Numbers(i))
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Appends the given collection's values to Numbers without clearing it first, so calling it
    ''' twice doubles the list.
    ''' </summary>
    Public Sub Copy(target As TCollection(Of Decimal))
        Dim number As Decimal
        For i As Integer = 0 To target.Count - 1
            number = target(i)
            Numbers.Add(number)
        Next
    End Sub

    ''' <summary>
    ''' Compares position by position, so order matters: {1, 2} against {2, 1} is False, as is any
    ''' difference in count.
    ''' </summary>
    Public Function IsEqual(target As TCollection(Of Decimal)) As Boolean
        If target.Count <> Numbers.Count Then Return False
        For i As Integer = 0 To target.Count - 1
            If Numbers(i) <> target(i) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes grouping as its integer value and every number with the invariant culture, so 1.5 is
    ''' stored as "1.5" whatever the user's culture. With a writer of Nothing it writes nothing and
    ''' returns Nothing.
    ''' </summary>
    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Attribute order matters, because ReadXml reads grouping as the first attribute and
            ' decimalPlaces as the next by position, not by name.
            writer.WriteAttributeString("grouping", CStr(CInt(Me.Grouping)))
            writer.WriteAttributeString("decimalPlaces", Me.DecimalPlaces.ToString(System.Globalization.CultureInfo.InvariantCulture))

            For i As Integer = 0 To Me.Numbers.Count - 1
                writer.WriteStartElement("number")
                writer.WriteAttributeString("value", Me.Numbers(i).ToString(System.Globalization.CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    Public Sub ReadXml(iterator As XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Me.Grouping = CType(CInt(iterator.Current.Value), CircleNumbersGroupingEnumeration)
            iterator.Current.MoveToNextAttribute()
            Me.DecimalPlaces = IntegerStringToInvariantInteger(iterator.Current.Value)
            ' Goes back to the element so that the later MoveNext calls move on from it and not
            ' from inside its attributes.
            iterator.Current.MoveToParent()

            Dim number As Decimal
            ' Reads the first attribute of each later node the iterator gives as a number and
            ' appends it; existing Numbers are kept.
            Do While iterator.MoveNext()
                iterator.Current.MoveToFirstAttribute()
                number = DecimalStringToInvariantDecimal(iterator.Current.Value)
                Me.Numbers.Add(number)
                iterator.Current.MoveToParent()
            Loop
        End If
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone carries over the scalar properties such as Task, Grouping and
        ' DecimalPlaces, so only the two collections need new copies.
        Dim clonedSet As CircleNumbersValueSet = CType(MemberwiseClone(), CircleNumbersValueSet)
        clonedSet._numbers = CType(_numbers.Clone(), TCollection(Of Decimal))
        clonedSet._selectedNumbers = CType(_selectedNumbers.Clone(), TCollection(Of Decimal))

        Return clonedSet
    End Function
#End Region
End Class
