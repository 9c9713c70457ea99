' Builds sets of mixed addition and subtraction exercises. Settings edited in a property grid
' drive GenerateNewData, which fills the shared NumberSet with one NumberGroup per exercise, and
' CreateExercises then wraps each group in an exercise that computes its own solution. Within each
' exercise, a row of 0/1 flags decides which positions after the first are subtrahends, and the
' upper bound of each subtrahend is capped at the running total. NumberSet is the state every
' later step reads, so GenerateNewData has to run before CreateExercises, SetRounding or
' SetFormatting. Settings and generated numbers are written to XML and read back.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Public Class AdditionSubtraction
    Inherits BasicOperations

#Region " Initializers "

    Public Sub New()
        ' WriteElement uses ElementName as the XML element that wraps this exercise set.
        ElementName = "AdditionSubtraction"

        Name = "Multiple Operations: Addition Subtraction"

        Instructions.Text = My.Resources.InstructionsAddition
    End Sub
#End Region

#Region " Members — Public Properties "

    <Browsable(True),
    TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
    Editor(GetType(Properties.Editors.EditorValues), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property NumberOfValues() As String = CType(4, String)

    <Browsable(True),
    TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
    Editor(GetType(Properties.Editors.EditorSubtrahends), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property NumberOfSubtrahends() As String = CType(2, String)

    <Browsable(True),
    PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 999999})>
    Public Property RangeHigh() As Integer = 9

    <Browsable(True),
    PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {0, 999999})>
    Public Property RangeLow() As Integer = 1

    <Browsable(True),
    PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})>
    Public Property Distribution() As DistributionEnumeration = DistributionEnumeration.Normal

#End Region

#Region " Methods — Public "

    ''' <summary>
    ''' Adds the grid rows between GetInitialProperties, which supplies the parent row, and
    ''' GetFinalProperties, which runs last. Rows tagged ExerciseSetGenerate are the settings that
    ''' GenerateNewData reads. Orientation is the only row tagged ExerciseSetUpdate.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim root As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing


        root = GetInitialProperties(propGrid)

        'orientation
        propEnum = propGrid.AppendProperty(root, 3, "Exercise Orientation", Me, "Orientation", "")

        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes the orientation row tall enough to give each radio-button choice its own line.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length

        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the exercise orientation."

        'number of values

        propEnum = propGrid.AppendProperty(root, 1, "Number of Values", Me, "NumberOfValues", "")

        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the number of values in each exercise. Select multiple values to vary the number of values in the exercise set. Example: 3|4 will produce a set of 3 and 4 value exercises."

        'number of subtrahends
        propEnum = propGrid.AppendProperty(root, 1, "Number of Subtrahends", Me, "NumberOfSubtrahends", "")

        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum.Property.Comment = "Sets the number of subtrahends in each exercise. Note that subtrahends will always be at least one less than the total number of values and that if the number of subtrahends exceed the number of addends the first addend will be greater than the selected ranges to avoid negative values."
        'range

        Dim myRange As String = 0.ToString("N0", CultureInfo.CurrentCulture) & " to " & 999999.ToString("N0", CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(root, 1, "Range High", Me, "RangeHigh", "")

        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & myRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(root, 1, "Range Low", Me, "RangeLow", "")

        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & myRange
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh

        ' The low bound is passed through CheckMinValue against high before any range is derived
        ' from it.
        low = Utilities.CheckMinValue(low, high)

        ' Midpoint of the range, using integer division. For low 1 and high 9 this is (9-1)\2+1 =
        ' 5. It serves as the floor for the first value when addends and subtrahends are equal,
        ' and as the ceiling for subtrahends in most other cases.
        Dim range As Integer = (high - low) \ 2 + low

        Dim digitRanges As TCollection(Of DigitRange) = Utilities.SetRanges(low, high)

        Dim myNumber As Number = Nothing
        Dim myNumberGroup As NumberGroup = Nothing
        Dim exerciseValues(), subtrahends() As Integer

        ' Both arrays hold one entry per exercise, so index i refers to the same exercise in each.
        exerciseValues = GetNumberOfValues()
        subtrahends = GetNumberOfSubtrahends()

        'ensure subtrahends are less than exerciseValues
        Dim i As Integer

        ' Ensures at least one addend besides the first position. For example, 3 values with 3
        ' subtrahends becomes 2 subtrahends.
        For i = 0 To exerciseValues.Length - 1
            If subtrahends(i) >= exerciseValues(i) Then
                subtrahends(i) = exerciseValues(i) - 1
            End If
        Next i

        Dim myRows As New TCollection(Of ArrayList)

        Dim numValues As Integer
        Dim tempnumsub As Integer
        Dim currentnumcolumns As Integer
        Dim myrowData As ArrayList
        Dim myRandomAddend As Integer
        Dim j As Integer

        For i = 0 To exerciseValues.Length - 1
            numValues = exerciseValues(i)
            currentnumcolumns = numValues
            tempnumsub = subtrahends(i)
            myrowData = New ArrayList
            'this block generates the matrix of 1s and 0s used to determine the exercise values
            'column one is always 0. While fewer subtrahends remain than columns, cells are randomly 0 or 1;
            'when the remaining subtrahends fill the remaining columns, cells are set to 1.
            'when the tempnumsub count goes to zero, every remaining cell in the row is set to 0.
            For j = 0 To numValues - 1
                If j = 0 Then
                    myrowData.Add(0)
                Else
                    If tempnumsub > 0 Then
                        If tempnumsub < currentnumcolumns Then
                            myRandomAddend = MyRandom.Next(2)
                            myrowData.Add(myRandomAddend)

                            If myRandomAddend = 1 Then
                                tempnumsub -= 1
                            End If
                        Else
                            myrowData.Add(1)
                            tempnumsub -= 1
                        End If
                    Else
                        myrowData.Add(0)
                    End If
                End If
                currentnumcolumns -= 1
            Next j
            myRows.Add(myrowData)
        Next i

        Dim numrows As Integer
        Dim selectedValue As Integer
        Dim horzRange, selectedsubtrahends, offset, direction, maxFirstvalue, minFirstvalue As Integer

        ' Groups are cleared first so that IsDuplicate compares each new group only against groups
        ' produced in this run.
        NumberSet.Groups.Clear()
        DuplicateCount = 0

        For i = 0 To myRows.Count - 1
            myrowData = myRows(i)
            numrows = exerciseValues(i)
            selectedsubtrahends = subtrahends(i)
            ' horzRange is the number of addends including the first value. direction is addends
            ' minus subtrahends, and offset is its negative.
            horzRange = numrows - selectedsubtrahends
            offset = selectedsubtrahends - horzRange
            direction = horzRange - selectedsubtrahends

            ' Makes up to 101 attempts to build a group that does not repeat an earlier one. If
            ' the last attempt is still a duplicate, it is counted in DuplicateCount and kept
            ' anyway.
            For j = 0 To 100
                myNumberGroup = New NumberGroup

                selectedValue = 0
                For k As Integer = 0 To numrows - 1
                    If k = 0 Then
                        myNumber = New Number
                        ' The first value's range depends on the addend and subtrahend balance.
                        ' With equal counts it is drawn from the midpoint to high. With more
                        ' addends it uses the full range. With more subtrahends both bounds are
                        ' raised by range*offset. Example: low 1, high 9, 4 values and 3
                        ' subtrahends gives range 5 and offset 2, so the first value is drawn from
                        ' 11 to 19.
                        Select Case direction
                            Case 0
                                maxFirstvalue = high
                                minFirstvalue = range
                            Case Is > 0
                                maxFirstvalue = high
                                minFirstvalue = low
                            Case Is < 0
                                maxFirstvalue = high + range * offset
                                minFirstvalue = low + range * offset
                        End Select
                        myNumber.GeneratedValue = Utilities.GetDistributedRandomInteger(minFirstvalue, maxFirstvalue, Distribution, digitRanges)
                        myNumber.NumberType = NumberTypeEnumeration.Addition

                        selectedValue += CInt(myNumber.GeneratedValue)
                    Else
                        If CInt(myrowData(k)) = 0 Then 'generates an addend
                            myNumber = New Number
                            maxFirstvalue = high
                            minFirstvalue = low
                            myNumber.GeneratedValue = Utilities.GetDistributedRandomInteger(minFirstvalue, maxFirstvalue, Distribution, digitRanges)
                            myNumber.NumberType = NumberTypeEnumeration.Addition

                            selectedValue += CInt(myNumber.GeneratedValue)
                        Else 'generates a subtrahend
                            myNumber = New Number

                            ' Subtrahends use the full low to high range only when addends
                            ' outnumber subtrahends by two or more. Otherwise they are held
                            ' between low and the midpoint.
                            If direction > 1 Then
                                maxFirstvalue = high
                                minFirstvalue = low
                            Else
                                maxFirstvalue = range
                                minFirstvalue = low
                            End If

                            ' Caps the subtrahend at the running total so far.
                            If maxFirstvalue >= selectedValue Then
                                maxFirstvalue = selectedValue
                            End If

                            ' If the running total falls below low, the lower bound is pulled down
                            ' to match so the two bounds never cross.
                            If minFirstvalue > maxFirstvalue Then
                                minFirstvalue = maxFirstvalue
                            End If

                            myNumber.GeneratedValue = Utilities.GetDistributedRandomInteger(minFirstvalue, maxFirstvalue, Distribution, digitRanges)


                            myNumber.NumberType = NumberTypeEnumeration.Subtraction

                            selectedValue -= CInt(myNumber.GeneratedValue)
                        End If
                    End If
                    myNumberGroup.Numbers.Add(myNumber)
                Next k
                ' The group is checked only after all its numbers are built, because IsDuplicate
                ' compares whole groups position by position.
                If IsDuplicate(myNumberGroup) = False Then Exit For
                If j >= 100 Then DuplicateCount += 1
            Next j

            NumberSet.Groups.Add(myNumberGroup)
        Next i

        ' Any unresolved duplicate sets ShowDuplicates.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        ' Clears Items first, so exercises are always rebuilt from the current NumberSet.
        ' ExerciseIndex matches each group's position, and EditItem relies on that index.
        Me.Items.Clear()

        Dim i As Integer

        For i = 0 To NumberSet.Groups.Count - 1
            Dim myExercise As New AdditionSubtractionExercise(NumberSet.Groups.Item(i))

            myExercise.CalculateSolution()
            myExercise.ExerciseIndex = i

            Me.Items.Add(myExercise)
        Next i
    End Sub

    ''' <summary>
    ''' Rounding is not applied to these exercises. Each number's ModifiedValue becomes an unrounded
    ''' decimal copy of its GeneratedValue.
    ''' </summary>
    Public Overrides Sub SetRounding()
        For Each myNumberGroup As NumberGroup In NumberSet.Groups
            For Each myNumber As Number In myNumberGroup.Numbers
                myNumber.ModifiedValue = CDec(myNumber.GeneratedValue)
                myNumber.Rounded = False
            Next myNumber
        Next myNumberGroup
    End Sub

    ''' <summary>
    ''' Every number is marked for decimal padding without currency, and its formatting is
    ''' recomputed from those flags.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        For Each myNumberGroup As NumberGroup In NumberSet.Groups
            For Each myNumber As Number In myNumberGroup.Numbers
                myNumber.DecimalPadding = True
                myNumber.Currency = False
                myNumber.SetDecimalFormatting()
            Next myNumber
        Next myNumberGroup
    End Sub

    ''' <summary>
    ''' Writes the outer element, then the General properties and the base class content, then an
    ''' Exercises element holding each exercise's own XML. The two end-element calls close Exercises
    ''' first and the outer element second, so their order must stay as it is.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        For Each myExercise As AdditionSubtractionExercise In Items
            writer = myExercise.WriteXml(writer)
        Next myExercise

        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the General properties and the base class content, then rebuilds number groups from
    ''' the first Exercises descendant. Each child element of Exercises becomes one NumberGroup, and
    ''' each element inside it becomes one Number. Groups are appended to whatever NumberSet already
    ''' holds.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        MyBase.ReadElement(iterator)

        Dim myNodes As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)

        myNodes.MoveNext()
        myNodes = myNodes.Current.SelectChildren(XPathNodeType.Element)

        If myNodes.Count > 0 Then
            Do While myNodes.MoveNext
                Dim myNumberGroup As New NumberGroup
                Dim myNumbers As XPathNodeIterator = myNodes.Current.SelectChildren(XPathNodeType.Element)

                Do While myNumbers.MoveNext
                    Dim myNumber As New Number

                    ' Attributes are read by position: the first is GeneratedValue, the second is
                    ' DecimalPlaces, the third is skipped, and the fourth is NumberType.
                    ' Reordering attributes in the XML would change which value lands where.
                    myNumbers.Current.MoveToFirstAttribute()
                    myNumber.GeneratedValue = Long.Parse(myNumbers.Current.Value, CultureInfo.InvariantCulture)
                    myNumbers.Current.MoveToNextAttribute()
                    myNumber.DecimalPlaces = Integer.Parse(myNumbers.Current.Value, CultureInfo.InvariantCulture)
                    myNumbers.Current.MoveToNextAttribute()
                    myNumbers.Current.MoveToNextAttribute()
                    myNumber.NumberType = Integer.Parse(myNumbers.Current.Value, CultureInfo.InvariantCulture)

                    myNumberGroup.Numbers.Add(myNumber)

                    ' Returns the navigator from the attribute to its element so that the next
                    ' MoveNext moves on to the following number.
                    myNumbers.Current.MoveToParent()
                Loop

                NumberSet.Groups.Add(myNumberGroup)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when an exercise item's Edit call reports a change. In that case the
    ''' answer bank entry at the exercise's index is replaced with the new formatted solution.
    ''' Instructions items and other item types return False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return False

        Select Case item.ItemType
            Case ItemTypeEnumeration.Exercise
                Dim myExercise As AdditionSubtractionExercise = TryCast(item, AdditionSubtractionExercise)

                If myExercise IsNot Nothing Then
                    If myExercise.Edit = True Then
                        AnswerBank.ChangeAnswerBank(myExercise.ExerciseIndex, myExercise.NumberGroup.Solution.FormattedValue)

                        Return True
                    End If
                End If
            Case ItemTypeEnumeration.Instructions

            Case Else
                Return False
        End Select

        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone is shallow, so NumberSet is cloned separately to keep the copy from
        ' sharing groups with this instance. The copy is then passed through the Clone overload
        ' that takes an object.
        Dim myNew As AdditionSubtraction = CType(MemberwiseClone(), AdditionSubtraction)

        myNew.NumberSet = CType(NumberSet.Clone, MyMath.NumberSet)
        myNew = CType(Clone(myNew), AdditionSubtraction)

        Return myNew
    End Function

#End Region

#Region " Methods — Private "

    ''' <summary>
    ''' Two groups match only if they have the same count and the same GeneratedValue and NumberType
    ''' at every position. The same numbers in a different order do not match.
    ''' </summary>
    Private Function IsDuplicate(ByVal myNumbergroup As MyMath.NumberGroup) As Boolean
        Dim isDuplicateGroup As Boolean

        For i As Integer = 0 To NumberSet.Groups.Count - 1
            If NumberSet.Groups(i).Numbers.Count = myNumbergroup.Numbers.Count Then
                isDuplicateGroup = True
                For j As Integer = 0 To NumberSet.Groups(i).Numbers.Count - 1
                    If myNumbergroup.Numbers(j).GeneratedValue <> NumberSet.Groups(i).Numbers(j).GeneratedValue OrElse myNumbergroup.Numbers(j).NumberType <> NumberSet.Groups(i).Numbers(j).NumberType Then
                        isDuplicateGroup = False
                        Exit For
                    End If
                Next j
                If isDuplicateGroup = True Then Return True
            End If
        Next i

        Return False
    End Function

    ''' <summary>
    ''' Splits the "|" list and gives each of NumberOfExercises exercises one entry picked at
    ''' random. For example, "3|4" yields a mix of 3s and 4s. On ArgumentOutOfRangeException the
    ''' error is reported through Exceptions.Handle and the function returns Nothing.
    ''' </summary>
    Private Function GetNumberOfValues() As Integer()
        Try
            Dim numbers() As String
            Dim index As Integer

            numbers = NumberOfValues.Split(New Char() {CChar("|")})

            Dim upBound As Integer = numbers.Length

            Dim exerciseNumbers(NumberOfExercises - 1) As Integer

            For index = 0 To exerciseNumbers.Length - 1
                Dim numValuesPicker As Integer = MyRandom.Next(0, upBound)
                exerciseNumbers(index) = CInt(numbers(numValuesPicker))
            Next index

            Return exerciseNumbers
        Catch ex As ArgumentOutOfRangeException
            Exceptions.Handle(ex)

            Return Nothing
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Works like GetNumberOfValues but reads NumberOfSubtrahends. The two picks are made
    ''' independently, so GenerateNewData later reconciles each pair.
    ''' </summary>
    Private Function GetNumberOfSubtrahends() As Integer()
        Try
            Dim numbers() As String
            Dim index As Integer

            numbers = NumberOfSubtrahends.Split(New Char() {CChar("|")})

            Dim upBound As Integer = numbers.Length

            Dim exerciseNumbers(NumberOfExercises - 1) As Integer

            For index = 0 To exerciseNumbers.Length - 1
                Dim numValuesPicker As Integer = MyRandom.Next(0, upBound)
                exerciseNumbers(index) = CInt(numbers(numValuesPicker))
            Next index

            Return exerciseNumbers
        Catch ex As ArgumentOutOfRangeException
            Exceptions.Handle(ex)

            Return Nothing
        Finally

        End Try
    End Function

#End Region

End Class
