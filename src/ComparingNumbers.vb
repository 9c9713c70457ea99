' Generates and stores a set of exercises in which each pair of numbers is compared with >, < or
' =. GenerateNewData draws integer pairs in the configured range, scales them to the chosen
' decimal places and has each value set compute its comparison. ExerciseSetUpdate repeats only the
' scaling and comparison and keeps the drawn integers. CreateExercises turns each value set into
' an exercise whose ExerciseIndex links it to its answer bank entry. The settings and value sets
' go to and from XML, and the range, decimals and distribution settings are shown in a property
' grid.
Imports ZallaLor.MathResourceStudio6.Items
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class ComparingNumbers
    Inherits GeneralOperations

#Region "Properties - Public"
    ''' <summary>
    ''' There is one value set per exercise, in exercise order; CreateExercises and EditItem rely on
    ''' matching them by index.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of ComparingNumbersValueSet)

    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of ComparingNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    ''' <summary>
    ''' The range defaults to 1 to 9999. The validator limits both ends to plus or minus
    ''' 2,000,000,000, matching the text built in GetProperties.
    ''' </summary>
    Private _rangeHigh As Integer = 9999
    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -2000000000, 2000000000)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property
    Private _rangeLow As Integer = 1
    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), -2000000000, 2000000000)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property
    Private _decimals As String = "0"
    <Browsable(True), TypeConverter(GetType(ZallaLor.MathResourceStudio6.Properties.TypeConverters.ConverterGeneric)), EditorAttribute(GetType(ZallaLor.MathResourceStudio6.Properties.Editors.EditorDecimals), GetType(UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(value As String)
            _decimals = value
        End Set
    End Property
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    <Browsable(True), PropertyValueDisplayedAsAttribute(New String() {"Normal", "Balanced"})> _
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

#End Region
#Region "Methods - Public"

    ''' <summary>
    ''' Range and distribution are tagged ExerciseSetGenerate, while Decimals is tagged
    ''' ExerciseSetUpdate. ExerciseSetUpdate reapplies the decimals to the existing integers without
    ''' drawing new ones.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim pstart As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        pstart = Me.GetSecondaryProperties(propGrid)

        Dim rangeMsg As String = (-2000000000).ToString("N0", Nothing) + " to " + (2000000000).ToString("N0", Nothing)

        p = propGrid.AppendProperty(pstart, 1, "Range High", Me, "RangeHigh", "")
        p.Property.Comment = "Sets the high end of the value range. Valid values: " + rangeMsg
        p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(pstart, 1, "Range Low", Me, "RangeLow", "")
        p.Property.Comment = "Sets the low end of the value range. Valid values: " + rangeMsg
        p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(pstart, 8001, "Decimals", Me, "Decimals", "")
        p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        p.Property.Comment = "Sets the number of decimal places in each number."

        p = propGrid.AppendProperty(pstart, 3, "Distribution", Me, "Distribution", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook()
        ' Sizes the radio-button row to the number of displayed values, which is two from the
        ' attribute on Distribution.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues().Length
        p.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        p.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        'final properties
        Me.GetFinalProperties(propGrid)

    End Sub
    ''' <summary>
    ''' The answer bank is marked as present but starts hidden.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.ElementName = "ComparingNumbers"
        Me.Name = "Comparing Numbers"
        Me.Instructions.Text = "Compare the numbers. Add: > or < or ="

        Me.AnswerBank.Visible = False


        'show answer bank....


        Me.HasAnswerBank = True 
    End Sub

    ''' <summary>
    ''' Decimals are applied to the newly drawn integers before the comparisons are computed.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Me.GenerateValues()
        Me.SetDecimalPlaces()
        Me.SetComparison()

    End Sub
    ''' <summary>
    ''' Reuses the stored integer pairs, so a change to Decimals rescales the same numbers and
    ''' recomputes the comparisons before the base update.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        'only called when modifying/creating an existing exercise set


        Me.SetDecimalPlaces()
        Me.SetComparison()

        MyBase.ExerciseSetUpdate()


    End Sub
    ''' <summary>
    ''' Each exercise gets up to 1001 draws. A pair equal, in order, to an earlier pair is rejected,
    ''' so (3, 5) and (5, 3) both count as new. On the last attempt, when c is 1000, a duplicate is
    ''' accepted and counted. ShowDuplicates is set if any duplicate was accepted.
    ''' </summary>
    Private Sub GenerateValues()

        Dim v1 As Integer
        Dim v2 As Integer
        Dim r1 As Integer = Me.RangeLow
        Dim r2 As Integer = Me.RangeHigh
        Dim c As Integer
        Dim isDup As Boolean
        Dim vs As ComparingNumbersValueSet

        r1 = MyMath.Utilities.CheckMinValue(r1, r2)

        Dim range As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(r1, r2)

        Me.ValueSets.Clear()
        Me.DuplicateCount = 0

        For index As Integer = 0 To Me.NumberOfExercises - 1
            c = 0

            Do
                v1 = MyMath.Utilities.GetDistributedRandomInteger(r1, r2, Me.Distribution, range)
                v2 = MyMath.Utilities.GetDistributedRandomInteger(r1, r2, Me.Distribution, range)

                ' isDup ends True only when a match exits the loop. For the first exercise the
                ' loop is empty, so isDup keeps its initial False.
                For i1 = 0 To index - 1
                    If v1 = Me.ValueSets.Item(i1).IValue1 And _
                        v2 = Me.ValueSets.Item(i1).IValue2 Then
                        isDup = True
                        Exit For
                    Else
                        isDup = False
                    End If
                Next

                If isDup = False Then
                    vs = New ComparingNumbersValueSet
                    vs.IValue1 = v1
                    vs.IValue2 = v2

                    Me.ValueSets.Add(vs)
                    Exit Do
                Else
                    ' This branch is reached only for a duplicate on the final attempt; the
                    ' condition c > 1000 then ends the Do.
                    If c = 1000 Then
                        vs = New ComparingNumbersValueSet
                        vs.IValue1 = v1
                        vs.IValue2 = v2

                        Me.ValueSets.Add(vs)
                        Me.DuplicateCount += 1
                    End If
                End If

                c += 1
            Loop Until c > 1000

        Next

        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True

        End If

    End Sub
    ''' <summary>
    ''' Each value reads its own decimal count from x, and the integer is scaled by 0.1 raised to
    ''' that count. For example, 4567 with a count of 2 becomes 45.67, and a count of 0 leaves it
    ''' whole.
    ''' </summary>
    Private Sub SetDecimalPlaces()

        'get decimal place count
        Dim c As Integer

        'get decimal places
        Dim x = MyMath.Utilities.GetDecimalPlaces(Me.Decimals, 100)
        Dim m As Decimal

        For Each vs As ComparingNumbersValueSet In Me.ValueSets

            'value 1
            c = x(MyMath.Utilities.GetDecimalCounter)
            m = CDec(Math.Pow(0.1, c))
            vs.DValue1 = vs.IValue1 * m

            'value 2
            c = x(MyMath.Utilities.GetDecimalCounter)
            m = CDec(Math.Pow(0.1, c))
            vs.DValue2 = vs.IValue2 * m

        Next
    End Sub
    Private Sub SetComparison()

        'set comparison for each valueset
        For Each vs As ComparingNumbersValueSet In Me.ValueSets
            vs.CompareValues()
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds Items from scratch with one exercise per value set, storing the index that EditItem
    ''' uses to update the matching answer bank entry.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        Me.Items.Clear()

        Dim e As ComparingNumbersExercise
        Dim index As Integer

        For index = 0 To Me.ValueSets.Count - 1
            e = New ComparingNumbersExercise(Me.ValueSets.Item(index))
            e.ExerciseIndex = index
            Me.Items.Add(e)
        Next


    End Sub
    ''' <summary>
    ''' Value sets are reordered through a scrambled index list and re-added as clones.
    ''' CreateExercises then rebuilds Items in the new order, so each ExerciseIndex follows the
    ''' shuffled position.
    ''' </summary>
    Public Overrides Sub Shuffle()
        'use to scramble exercises
        'note: use only if you want the exerise set randomized when it is loaded.... 

        Dim scrambledList As New MyCollections.TCollection(Of ComparingNumbersValueSet)
        Dim scrambledItems As New Items.ItemCollection
        Dim index As Integer
        Dim list As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        'note: watch for the localized object type or numeric property type, i.e., DoubleValue, StringValue, etc...

        For index = 0 To ValueSets.Count - 1

            'valuesets
            scrambledList.Add(CType(ValueSets.Item(list.Item(index)).Clone, ComparingNumbersValueSet))

            'exercises
            scrambledItems.Add(CType(Me.Items.Item(list.Item(index)).Clone, Items.Exercise))
        Next

        ValueSets.Clear()
        Me.Items.Clear()

        'valuesets
        For Each v As Object In scrambledList
            ValueSets.Add(CType(v.Clone, ComparingNumbersValueSet))
        Next

        'exercises
        Me.CreateExercises()
        Me.CreateStructure()

    End Sub

    ''' <summary>
    ''' Writes the namespaced element, the General properties and the base content, then a ValueSets
    ''' container with one child per value set; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each vs As ComparingNumbersValueSet In Me.ValueSets
            writer = vs.WriteXml(writer)
        Next

        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function
    ''' <summary>
    ''' Options carry only the settings, not the value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' After the properties and base content, this finds the first ValueSets descendant. Each child
    ''' element's own children are handed to a new value set, which is appended to whatever
    ''' ValueSets already holds.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)

            Dim nlist As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            Dim miterator As XPathNodeIterator
            nlist.MoveNext()

            nlist = nlist.Current.SelectChildren(XPathNodeType.Element)

            Dim vs As ComparingNumbersValueSet
            If nlist.Count > 0 Then
                While nlist.MoveNext
                    miterator = nlist.Current.SelectChildren(XPathNodeType.Element)
                    vs = New ComparingNumbersValueSet
                    vs.ReadXml(miterator)
                    ValueSets.Add(vs)
                End While
            End If

        End If
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)

        End If
    End Sub
    ''' <summary>
    ''' Only exercise items of this exercise type are edited. After a confirmed edit, the answer
    ''' bank entry at the exercise's index receives the new solution; in every other case the method
    ''' returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If Not item Is Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim e As ComparingNumbersExercise = TryCast(item, ComparingNumbersExercise)

                If Not e Is Nothing Then
                    If e.Edit() = True Then
                        Me.AnswerBank.ChangeAnswerBank(e.ExerciseIndex, e.AcquireFormattedSolution())

                        Return True

                    End If
                End If
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' The memberwise copy would share the value-set collection, so it gets the collection's clone
    ''' before the base class completes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim cn As ComparingNumbers = CType(Me.MemberwiseClone, ComparingNumbers)
        cn._valueSets = CType(Me.ValueSets.Clone, MyCollections.TCollection(Of ComparingNumbersValueSet))

        cn = CType(MyBase.Clone(cn), ComparingNumbers)

        Return cn

    End Function
#End Region

End Class
