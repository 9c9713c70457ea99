' Builds, edits and stores a set of whole-number division exercises. GenerateNewData creates one
' two-number group per exercise in NumberSet. GenerateNumberPairs then fills each group: it draws
' a divisor and a quotient from their own ranges and stores their product as the dividend, so
' every dividend divides evenly. CreateExercises wraps each group in a BasicDivisionExercise, and
' its index links it to the answer bank entry that EditItem replaces. The Divisor and Quotient
' objects hold the ranges for the grid and the XML methods, and Clone gives each copy its own
' instances.
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Public Class BasicDivision
    Inherits BasicOperations


#Region "Declarations"

    ''' <summary>
    ''' Range and distribution for the first number of each group. ReadProperties fills it in place,
    ''' and Clone replaces it with a copy.
    ''' </summary>
    Private _divisor As New BasicDivisionDivisor
    ''' <summary>
    ''' Range and distribution for the quotient. The quotient is drawn but never stored in a group;
    ''' it only sets the dividend.
    ''' </summary>
    Private _quotient As New BasicDivisionQuotient

#End Region

#Region "Construction"

    Public Sub New()

        Me.ElementName = "BasicDivision"
        Me.Name = "Basic Division"
        Me.Instructions.Text = My.Resources.InstructionsDivision

    End Sub

#End Region

#Region "Properties"

    Public Property Divisor As BasicDivisionDivisor
        Get
            Return Me._divisor
        End Get
        Set(value As BasicDivisionDivisor)
            Me._divisor = value
        End Set
    End Property

    Public Property Quotient As BasicDivisionQuotient
        Get
            Return Me._quotient
        End Get
        Set(value As BasicDivisionQuotient)
            Me._quotient = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The divisor and quotient subcategories go under the category returned by
    ''' GetSecondaryProperties, before GetFinalProperties adds the rest.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnumCategory As PropertyEnumerator = Nothing
        propEnumCategory = GetSecondaryProperties(propGrid)
        Me.Divisor.GetProperties(propGrid, propEnumCategory, "Divisor")
        Me.Quotient.GetProperties(propGrid, propEnumCategory, "Quotient")
        GetFinalProperties(propGrid)

    End Sub

    Public Overrides Sub GenerateNewData()

        ' Starts from an empty set, so earlier exercises are discarded. With NumberOfExercises at
        ' 0 no groups are made, and GenerateNumberPairs has nothing to fill.
        Me.NumberSet.Groups.Clear()

        Dim index As Integer
        Dim MyNumber As MyMath.Number
        Dim MyGroup As MyMath.NumberGroup

        For index = 0 To Me.NumberOfExercises - 1
            ' Each group gets exactly two empty numbers. Position 0 becomes the divisor and
            ' position 1 the dividend in GenerateNumberPairs.
            MyGroup = New MyMath.NumberGroup
            MyNumber = New MyMath.Number
            MyGroup.Numbers.Add(MyNumber)
            MyNumber = New MyMath.Number
            MyGroup.Numbers.Add(MyNumber)
            Me.NumberSet.Groups.Add(MyGroup)
        Next

        GenerateNumberPairs()

    End Sub

    ''' <summary>
    ''' Refills every existing group with a fresh divisor and dividend. Each group must already hold
    ''' at least two numbers, as GenerateNewData leaves them.
    ''' </summary>
    Public Sub GenerateNumberPairs()

        Dim divisorLow As Integer = Me.Divisor.RangeLow
        Dim quotientLow As Integer = Me.Quotient.RangeLow
        Dim divisorHigh As Integer = Me.Divisor.RangeHigh
        Dim quotientHigh As Integer = Me.Quotient.RangeHigh
        Dim divisorDistribution As Enumerations.DistributionEnumeration = Me.Divisor.Distribution
        Dim quotientDistribution As Enumerations.DistributionEnumeration = Me.Quotient.Distribution

        ' Reset so that only duplicates from this run are counted.
        Me.DuplicateCount = 0

        ' The low bounds are checked against the high bounds first, so the adjusted lows feed both
        ' the digit ranges below and every random draw.
        divisorLow = MyMath.NumberSet.CheckMinValue(divisorLow, divisorHigh)
        quotientLow = MyMath.NumberSet.CheckMinValue(quotientLow, quotientHigh)

        Dim MyGroup As MyMath.NumberGroup
        Dim divisorNumber As MyMath.Number
        Dim dividendNumber As MyMath.Number
        Dim quotientValue As Integer
        Dim attempts As Integer
        Dim groupIndex As Integer
        ' Digit ranges are built once per run and passed to every draw along with the chosen
        ' distribution.
        Dim divisorRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(divisorLow, divisorHigh)
        Dim quotientRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(quotientLow, quotientHigh)

        For Each MyGroup In Me.NumberSet.Groups
            divisorNumber = MyGroup.Numbers(0)
            dividendNumber = MyGroup.Numbers(1)
            ' Each group gets up to 1001 tries, with attempts running from 0 through 1000, to find
            ' a pair that CheckForDuplicates does not flag.
            attempts = 0
            Do
                divisorNumber.GeneratedValue = MyMath.Utilities.GetRandomLong(divisorLow, divisorHigh, divisorDistribution, divisorRanges)
                quotientValue = CInt(MyMath.Utilities.GetRandomLong(quotientLow, quotientHigh, quotientDistribution, quotientRanges))
                ' The dividend is the product, so the division is exact: divisor 7 and quotient 8
                ' give 56 ÷ 7.
                dividendNumber.GeneratedValue = divisorNumber.GeneratedValue * quotientValue
                ' groupIndex tells CheckForDuplicates which group is being tested. It advances
                ' once per group, after its loop ends.
                If Me.NumberSet.CheckForDuplicates(groupIndex, MyGroup) = False Then
                    Exit Do
                End If
                ' Only the last try counts. If pair 1001 is still flagged, it is kept,
                ' DuplicateCount rises by one and the loop ends.
                If attempts = 1000 Then Me.DuplicateCount += 1
                attempts += 1
            Loop While attempts <= 1000
            groupIndex += 1
        Next

        ' ShowDuplicates is only ever set here, never cleared.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

    End Sub

    Public Overrides Sub CreateExercises()

        ' Rebuilds the items from NumberSet. Each exercise keeps its position as ExerciseIndex so
        ' its answer bank entry can be found later.
        Me.Items.Clear()

        Dim index As Integer
        Dim MyExercise As BasicDivisionExercise

        For index = 0 To Me.NumberSet.Groups.Count - 1
            MyExercise = New BasicDivisionExercise(Me.NumberSet.Groups(index))
            MyExercise.CalculateSolution()
            MyExercise.ExerciseIndex = index
            Me.Items.Add(MyExercise)
        Next

    End Sub

    ''' <summary>
    ''' Returns True only when the item is a BasicDivisionExercise and its Edit call returns True.
    ''' The new formatted solution then replaces the answer bank entry at that exercise's index.
    ''' Nothing or any other item returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As MathResourceStudio6.Items.Item) As Boolean

        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim MyExercise As BasicDivisionExercise = TryCast(item, BasicDivisionExercise)
                If MyExercise IsNot Nothing Then
                    If MyExercise.Edit() Then
                        Me.AnswerBank.ChangeAnswerBank(MyExercise.ExerciseIndex, MyExercise.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If
        End If

        Return False

    End Function

#End Region

#Region "XML"

    ''' <summary>
    ''' Writes one element named by ElementName containing, in order: the General, Divisor and
    ''' Quotient property sets, the base content, an Exercises element and a HiddenValues list.
    ''' ReadElement looks for these same names, so both must change together.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        XmlUtilities.WriteProperties(writer, Me.Quotient, "Quotient")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each MyExercise As BasicDivisionExercise In Me.Items
            writer = MyExercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        ' Each hidden value becomes its own value element, read back through
        ' IntegerStringToInvariantInteger.
        For Each MyValue As Integer In Me.HiddenValues
            writer.WriteElementString("value", CStr(MyValue))
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes only the settings, with no exercises or hidden values, under the section names that
    ''' ReadOptions reads.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        XmlUtilities.WriteProperties(writer, Me.Quotient, "Quotient")
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Nothing is ignored. The property sections and base content are read first. Then each child
    ''' of the first Exercises element becomes a new group, appended to NumberSet.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")
            XmlUtilities.ReadProperties(iterator, Me.Quotient, "Quotient", "QuotientProperties")
            MyBase.ReadElement(iterator)

            Dim exerciseIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            exerciseIterator.MoveNext()
            ' Narrows to the child elements of the first Exercises element, one per exercise.
            exerciseIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)

            Dim numberIterator As XPathNodeIterator
            Dim MyGroup As MyMath.NumberGroup
            Dim MyNumber As MyMath.Number

            If exerciseIterator.Count > 0 Then
                While exerciseIterator.MoveNext()
                    MyGroup = New MyMath.NumberGroup
                    ' Each child element of an exercise is one number, read from its attributes.
                    numberIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
                    While numberIterator.MoveNext()
                        MyNumber = New MyMath.Number
                        ' Attribute order matters: the first attribute is parsed as the generated
                        ' value and the second as the decimal places, both with the invariant
                        ' culture.
                        numberIterator.Current.MoveToFirstAttribute()
                        MyNumber.GeneratedValue = Long.Parse(numberIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)
                        numberIterator.Current.MoveToNextAttribute()
                        MyNumber.DecimalPlaces = Integer.Parse(numberIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)
                        MyGroup.Numbers.Add(MyNumber)
                        ' Moves back from the attribute to its element before the next MoveNext.
                        numberIterator.Current.MoveToParent()
                    End While
                    Me.NumberSet.Groups.Add(MyGroup)
                End While
            End If

            ' HiddenValues is optional; values are added only when the element exists and has
            ' child elements.
            Dim hiddenIterator As XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
            If hiddenIterator.Count > 0 Then
                hiddenIterator.MoveNext()
                hiddenIterator = hiddenIterator.Current.SelectChildren(XPathNodeType.Element)
                If hiddenIterator.Count > 0 Then
                    While hiddenIterator.MoveNext()
                        Me.HiddenValues.Add(MyMath.Utilities.IntegerStringToInvariantInteger(hiddenIterator.Current.Value))
                    End While
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the three property sets and then the base options, the same order WriteOptions writes
    ''' them. Nothing is ignored.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")
            XmlUtilities.ReadProperties(iterator, Me.Quotient, "Quotient", "QuotientProperties")
            MyBase.ReadOptions(iterator)
        End If

    End Sub

#End Region

#Region "ICloneable"

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies references. The set and both settings objects are therefore
        ' swapped for their own clones, so the copy shares none of them with the original.
        Dim MyDivision As BasicDivision = DirectCast(Me.MemberwiseClone(), BasicDivision)
        MyDivision.NumberSet = DirectCast(Me.NumberSet.Clone(), MyMath.NumberSet)
        MyDivision.Divisor = DirectCast(Me.Divisor.Clone(), BasicDivisionDivisor)
        MyDivision.Quotient = DirectCast(Me.Quotient.Clone(), BasicDivisionQuotient)
        ' The partly built copy is passed to the Clone overload that takes an instance, and that
        ' result is returned.
        MyDivision = DirectCast(Clone(MyDivision), BasicDivision)
        Return MyDivision

    End Function

#End Region

End Class
