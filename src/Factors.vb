' Builds a set of factoring exercises. It draws whole numbers from a configurable range, stores
' each in a FactorsValueSet, and wraps each value set in a FactorsExercise item. A new set runs in
' a fixed order: draw the numbers, compute the solutions, build the exercises, then build their
' structure. Reopening a saved document skips the draw because ReadElement has already filled
' ValueSets. The IncludeOneAndNumber flag is copied into every value set before its solution is
' calculated, and the layout pass gives all exercises one shared answer-line width.
Imports System.ComponentModel
Imports System.Globalization
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath

Public Class Factors
    Inherits ExerciseSet

#Region "Class Variables"
    ''' <summary>
    ''' Holds the drawn numbers. Items is always rebuilt from this collection in the same order, so
    ''' position i here matches ExerciseIndex i.
    ''' </summary>
    Private _valueSets As New TCollection(Of FactorsValueSet)
    ''' <summary>
    ''' The default range is 1 to 99. The setters do no checking of their own, so RangeLow can
    ''' exceed RangeHigh until GenerateNewData runs CheckMinValue.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    Private _includeOneAndNumber As Boolean = True
#End Region

#Region "Properties"
    Public ReadOnly Property ValueSets As TCollection(Of FactorsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
    <Browsable(True)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
    <Browsable(True)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    <PropertyValueDisplayedAs("Normal", "Balanced")>
    <Browsable(True)>
    Public Property Distribution As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property


    <PropertyValueDisplayedAs("", "")>
    <Browsable(True)>
    Public Property IncludeOneAndNumber As Boolean
        Get
            Return _includeOneAndNumber
        End Get
        Set(value As Boolean)
            _includeOneAndNumber = value
        End Set
    End Property
#End Region

#Region "Constructor"
    Public Sub New()
        ElementName = "Factors"
        Name = "Factors"
        Instructions.Text = "List the factors for each number."
        HasAnswerBank = True
    End Sub
#End Region

#Region "Overrides"
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException(NameOf(propGrid))
        End If
        Dim thisProp As PropertyEnumerator = Nothing
        Dim prop As PropertyEnumerator = Nothing
        thisProp = GetInitialProperties(propGrid)
        ' Builds the valid-range text for both range descriptions from the same bounds as the
        ' validator attributes, with group separators for the current culture, for example "0 to
        ' 9,999" under en-US.
        Dim minMax As String = 0.ToString("N0", CultureInfo.CurrentCulture) _
                                & " to " & 9999.ToString("N0", CultureInfo.CurrentCulture)
        'RangeHigh-------------------------------------------------------
        prop = propGrid.AppendProperty(thisProp, 1, "Range High", Me, NameOf(RangeHigh), "")
        prop.Property.Comment = "Sets the high end of the value range. Valid values: " & minMax
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'RangeLow-------------------------------------------------------
        prop = propGrid.AppendProperty(thisProp, 1, "Range Low", Me, NameOf(RangeLow), "")
        prop.Property.Comment = "Sets the low end of the value range. Valid values: " & minMax
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'Distribution-------------------------------------------------------
        prop = propGrid.AppendProperty(thisProp, 3, "Distribution", Me, NameOf(Distribution), "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        prop.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives one row per radio button, so the two labels from PropertyValueDisplayedAs make the
        ' multiplier 2.
        prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
        prop.Property.Comment = "Determines whether numbers have a normal or balanced distribution " _
            & "of values across the selected range."
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        'IncludeOneAndNumber---------------------------------------------------------
        prop = propGrid.AppendProperty(thisProp, 2, "Include 1 and Number", Me, NameOf(IncludeOneAndNumber), "")
        prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        prop.Property.Value.Look = New PropertyCheckboxLook
        ' Only SetSolutions reads this flag, and ExerciseSetUpdate reruns only that step, so
        ' toggling it recomputes the factors without drawing new numbers.
        prop.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        prop.Property.Comment = "Sets whether 1 and the original number are included in the factors."
        '(must be last item)---------------------------------------------------------
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Each step uses the output of the one before it: solutions need value sets, exercises wrap
    ''' value sets, and the structure is built on the exercises. The base class runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Rebuilds everything from the loaded numbers instead of drawing new ones, and refreshes the
    ''' formatting before the base setup runs.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()

        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()

        'Refresh page structure
        Me.RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        Me.SetSolutions()

        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim valueSet As FactorsValueSet
        Dim val As Integer
        Dim rangeLow As Integer = Me.RangeLow
        Dim rangeHigh As Integer = Me.RangeHigh

        ' Works on local copies, so the stored RangeLow keeps the user's value even if
        ' CheckMinValue returns a different low bound.
        rangeLow = Utilities.CheckMinValue(rangeLow, rangeHigh)
        Dim duplicate As Boolean
        Dim ranges As TCollection(Of DigitRange) = Utilities.SetRanges(rangeLow, rangeHigh)

        Me.ValueSets.Clear()
        Me.DuplicateCount = 0

        For i As Integer = 0 To Me.NumberOfExercises - 1
            Dim index As Integer = 0
            ' Each exercise gets up to 1001 draws (index 0 through 1000). A draw is kept as soon
            ' as it differs from every number stored for earlier exercises, and the first exercise
            ' has nothing to compare against.
            Do
                val = Utilities.GetDistributedRandomInteger(rangeLow, rangeHigh, Distribution, ranges)

                'Check for duplicates and re-generate if found
                'If 1000 attempts to find a unique value, use the last generated value...
                'There are likely not enough unique values for the range,
                'so just allow the duplicate and continue.
                For count As Integer = 0 To i - 1
                    If val = Me.ValueSets.Item(count).NumericValue Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next

                If duplicate = False Then
                    valueSet = New FactorsValueSet()
                    valueSet.NumericValue = val
                    Me.ValueSets.Add(valueSet)
                    Exit Do
                End If
                ' On the final draw the value is kept even though it repeats, and it is counted.
                ' Example: if the range yields only 5 distinct numbers and there are 8 exercises,
                ' at least 3 exercises end here, so DuplicateCount is 3 or more and ShowDuplicates
                ' is turned on.
                If index = 1000 Then
                    valueSet = New FactorsValueSet()
                    valueSet.NumericValue = val
                    Me.ValueSets.Add(valueSet)
                    Me.DuplicateCount += 1
                End If
                ' After the forced add, index becomes 1001, which ends the loop.
                index += 1
            Loop While index <= 1000
        Next
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' The flag must be assigned before CalculateSolution so that each solution follows the current
    ''' setting.
    ''' </summary>
    Private Sub SetSolutions()
        For Each set1 As FactorsValueSet In Me.ValueSets
            set1.IncludeOneAndNumber = Me.IncludeOneAndNumber
            set1.CalculateSolution()
        Next
    End Sub

    Public Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To Me.ValueSets.Count - 1
            ' Records the value set's position, which EditItem uses to update the matching answer
            ' bank entry.
            Dim exercise As New FactorsExercise(Me.ValueSets(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each item As Items.Exercise In Me.Items
            item.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Applies the fonts, colors and shared currency alignment first, then sets the answer-line
    ''' widths, and only then measures. This order makes the dimensions include the final line
    ''' width. Every item is treated as a FactorsExercise, as built by CreateExercises.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim value As Integer = Me.AcquireCurrencyAlignmentFactor

        For Each item As FactorsExercise In Me.Items
            item.CurrencyAlignmentFactor = value
            item.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            item.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        Me.SetAnswerLines()

        For Each item As FactorsExercise In Me.Items
            item.CalculateDimensions()
        Next
    End Sub

    Public Sub SetAnswerLines()
        ' index holds the running maximum. For example, label widths of 40, 65 and 52 give every
        ' exercise a width of 65, so the answer lines align. With no items, nothing is set.
        Dim index, count As Integer
        For Each item As Items.Exercise In Me.Items
            count = item.AcquireAnswerLabelWidth()
            If count > index Then index = count
        Next

        For Each item As Items.Exercise In Me.Items
            item.AnswerLineWidth = index
            item.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        Dim TestSet As New TCollection(Of FactorsValueSet)
        Dim originalPosition As Integer
        Dim tempList As New Items.ItemCollection
        ' iList is a reordering of 0 to Count-1. For example, {2, 0, 1} makes the new order old
        ' sets 2, 0, 1.
        Dim iList As TCollection(Of Integer) = Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        Dim index As Integer

        'Shuffle the value sets
        For index = 0 To Me.ValueSets.Count - 1
            originalPosition = iList.Item(index)
            TestSet.Add(CType(Me.ValueSets(originalPosition).Clone(), FactorsValueSet))
            tempList.Add(CType(Me.Items(originalPosition).Clone(), Exercise))
        Next index

        'Replace the value set collection
        Me.ValueSets.Clear()
        Me.Items.Clear()
        ' The exercises are rebuilt from the reordered value sets, so ExerciseIndex follows the
        ' new order.
        For Each vset As FactorsValueSet In TestSet
            Me.ValueSets.Add(CType(vset.Clone, FactorsValueSet))
        Next

        'Replace the exercise list
        Me.CreateExercises()
        Me.CreateStructure()
    End Sub

    Public Overrides Function WriteElement(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException(NameOf(writer))
        End If
        ' Writes the general properties, then the base exercise data, then a ValueSets child with
        ' one entry per value set. ReadElement expects this same order and namespace.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        'Exercise data
        writer = MyBase.WriteElement(writer)

        'Value Sets
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each Set1 As FactorsValueSet In Me.ValueSets
            writer = Set1.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException(NameOf(writer))
        End If
        ' Options carry only settings, not the drawn numbers.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If
        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)

        'Read Value Sets--------------------------------------------------------
        Dim k As Xml.XPath.XPathNodeIterator
        ' Because matchSelf is True, the current node can also match, and the first ValueSets
        ' match found is used. Each child element is one value set, and its own children go to
        ' ReadXml.
        With iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            .MoveNext()
            k = .Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        End With
        Dim valueSet As FactorsValueSet
        If k.Count > 0 Then
            While k.MoveNext
                valueSet = New FactorsValueSet()
                Dim m As Xml.XPath.XPathNodeIterator = k.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                valueSet.ReadXml(m)
                ' Adds to the existing collection, which this method does not clear.
                Me.ValueSets.Add(valueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item Is Nothing Then
            Return False
        End If
        ' Only FactorsExercise items are edited. A null item, any other item type or a cancelled
        ' edit returns False.
        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim item1 As FactorsExercise = TryCast(item, FactorsExercise)
            If item1 IsNot Nothing Then
                If item1.Edit() Then
                    ' Replaces the answer bank entry at the exercise's index with its formatted
                    ' solution after the edit.
                    Me.AnswerBank.ChangeAnswerBank(item1.ExerciseIndex, item1.AcquireFormattedSolution())
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        Dim obj As Factors = CType(MemberwiseClone(), Factors)
        ' MemberwiseClone leaves the copy sharing this collection, so the copy gets its own cloned
        ' collection before the Clone overload that takes the copy runs.
        obj._valueSets = CType(Me.ValueSets.Clone(), TCollection(Of FactorsValueSet))
        obj = CType(Me.Clone(obj), Factors)
        Return obj
    End Function
#End Region

End Class
