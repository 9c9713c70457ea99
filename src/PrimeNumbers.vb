' Defines an exercise set that draws random whole numbers in a configurable range and turns each
' into an exercise on prime factors. Generation runs as a fixed chain: GenerateNewData fills
' ValueSets, SetSolutions computes each answer, CreateExercises builds one exercise per value set,
' and CreateStructure and RefreshStructure build and size their controls. The range and
' distribution options are shown in a property grid and saved with the set. Value sets are saved
' as XML and reloaded, after which the same chain runs without drawing new numbers. Shuffle and
' clone keep ValueSets and Items matched by position.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' Represents an exercise set where a number is created and the user must find its prime factors.
''' </summary>
Public Class PrimeNumbers
    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' Kept parallel with Items: exercise i is built from value set i, and its ExerciseIndex
    ''' records that position.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of PrimeNumbersValueSet)
    Public ReadOnly Property ValueSets() As MyCollections.TCollection(Of PrimeNumbersValueSet)
        Get
            Return Me._valueSets
        End Get
    End Property

    ''' <summary>
    ''' Both range ends are limited to 0 through 99,999,999 by the grid's validator.
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99999999)>
    Public Property RangeHigh() As Integer = 99
    <ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99999999)>
    Public Property RangeLow() As Integer = 1
    <ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced

    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If (propGrid Is Nothing) Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim mainCollection As PropertyEnumerator = Nothing
        Dim subCollection As PropertyEnumerator = Nothing

        mainCollection = MyBase.GetInitialProperties(propGrid)

        ' New Integer() is zero, so this reads "0 to 99,999,999" in a culture that groups with
        ' commas, matching the validator limits.
        Dim rangeMinMaxString As String = New Integer().ToString("N0", System.Globalization.CultureInfo.CurrentCulture) &
                                         " to " & (99999999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

        subCollection = propGrid.AppendProperty(mainCollection, 1, "Range High", Me, "RangeHigh", "")
        subCollection.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeMinMaxString
        subCollection.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subCollection = propGrid.AppendProperty(mainCollection, 1, "Range Low", Me, "RangeLow", "")
        subCollection.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeMinMaxString
        subCollection.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        subCollection = propGrid.AppendProperty(mainCollection, 3, "Distribution", Me, "Distribution", "")
        subCollection.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        subCollection.Property.Value.Look = New PropertyRadioButtonLook()
        ' Gives one row per displayed choice, so each radio button gets its own line.
        subCollection.Property.HeightMultiplier = subCollection.Property.Value.GetDisplayedValues().Length
        subCollection.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        subCollection.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        MyBase.GetFinalProperties(propGrid)
    End Sub

    Sub New()
        MyBase.New()
        Me.ElementName = "PrimeNumbers"
        Me.Name = "Prime Numbers"
        Me.Instructions.Text = "List the prime factors for each number. Is the number prime?"
        Me.HasAnswerBank = True
    End Sub

    Public Overrides Sub ExerciseSetGenerate()

        ' Order matters: solutions need the new numbers, exercises need the value sets, and the
        ' structure needs the exercises.
        Me.GenerateNewData()
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

    Public Overrides Sub SetupAfterOpen(width As Integer)
        ' Numbers come from the opened file, so GenerateNewData is skipped and solutions,
        ' exercises and layout are rebuilt from the loaded value sets.
        Me.SetSolutions()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()

    End Sub

    Public Overrides Sub GenerateNewData()

        Dim vs As PrimeNumbersValueSet
        Dim n As Integer
        Dim attempts As Integer
        Dim rangeLow As Integer = Me.RangeLow
        Dim rangeHigh As Integer = Me.RangeHigh
        rangeLow = MyMath.Utilities.CheckMinValue(rangeLow, rangeHigh)
        Dim ranges As MyCollections.TCollection(Of DigitRange) = MyMath.Utilities.SetRanges(rangeLow, rangeHigh)
        Dim duplicate As Boolean

        ' DuplicateCount restarts at zero for each run, while ShowDuplicates is only switched on
        ' here, never off.
        Me.ValueSets.Clear()
        Me.DuplicateCount = 0

        For i As Integer = 0 To Me.NumberOfExercises - 1
            'initialize attempts to 0 for new number
            attempts = 0
            ' Each position gets up to 1001 draws. A draw equal to an earlier value set is
            ' rejected, but on the draw where attempts is 1000 the duplicate is kept and counted.
            ' Either way exactly one value set is added per exercise. Example: range 1 to 3 with
            ' five exercises gives three distinct numbers, then two duplicates and DuplicateCount
            ' 2.
            Do
                n = MyMath.Utilities.GetDistributedRandomInteger(rangeLow, rangeHigh, Me.Distribution, ranges)
                ' Compares against the i value sets added so far; duplicate ends True only if a
                ' match exits the loop. For i = 0 the loop does not run and duplicate keeps its
                ' initial False.
                For j = 0 To i - 1
                    If n = Me.ValueSets(j).NumericValue Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next
                If duplicate = False Then
                    vs = New PrimeNumbersValueSet
                    vs.NumericValue = n
                    Me.ValueSets.Add(vs)
                    Exit Do
                Else
                    If attempts = 1000 Then
                        'if no unique value, add the duplicate value and take note that duplicates were added to the value set
                        vs = New PrimeNumbersValueSet
                        vs.NumericValue = n
                        Me.ValueSets.Add(vs)
                        Me.DuplicateCount += 1
                    End If
                End If
                attempts += 1
            Loop Until attempts > 1000
        Next

        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If

    End Sub

    Private Sub SetSolutions()

        Dim vs As PrimeNumbersValueSet
        For Each vs In Me.ValueSets
            vs.CalculateSolution()
        Next

    End Sub

    Public Sub CreateExercises()
        ' Existing exercises are discarded and rebuilt from the current value sets.
        Me.Items.Clear()

        Dim i As Integer
        Dim exe As PrimeNumbersExercise

        For i = 0 To Me.ValueSets.Count - 1
            exe = New PrimeNumbersExercise(Me.ValueSets(i))
            ' Links the exercise to its answer-bank entry, which EditItem updates by this index.
            exe.ExerciseIndex = i
            Me.Items.Add(exe)
        Next
    End Sub

    Public Sub CreateStructure()

        Dim e As Items.Exercise
        For Each e In Me.Items
            e.CreateStructure()
        Next

    End Sub

    Public Sub RefreshStructure()

        Dim e As PrimeNumbersExercise
        ' Computed once and shared by every exercise.
        Dim currencyAlignmentFactor As Integer = Me.AcquireCurrencyAlignmentFactor

        For Each e In Me.Items
            e.CurrencyAlignmentFactor = currencyAlignmentFactor
            e.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            e.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        ' Answer lines are set after formatting, because their width comes from the measured
        ' answer labels, and before CalculateDimensions.
        Me.SetAnswerLines()

        For Each e In Me.Items
            e.CalculateDimensions()
        Next

    End Sub

    Public Sub SetAnswerLines()
        Dim e As Items.Exercise
        Dim w As Integer
        Dim lineWidth As Integer
        For Each e In Me.Items
            ' Every answer line takes the widest answer label: widths 40, 55 and 30 give 55 for
            ' each.
            lineWidth = e.AcquireAnswerLabelWidth()
            If lineWidth > w Then w = lineWidth
        Next
        For Each e In Me.Items
            e.AnswerLineWidth = w
            e.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next
    End Sub

    Public Overrides Sub Shuffle()

        Dim vsCol As New MyCollections.TCollection(Of PrimeNumbersValueSet)
        Dim exeCol As New Items.ItemCollection
        ' order holds the positions of the shuffled list; value set order(i) moves to position i.
        Dim order As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        Dim i As Integer

        For i = 0 To Me.ValueSets.Count - 1
            vsCol.Add(DirectCast(Me.ValueSets(order(i)).Clone, PrimeNumbersValueSet))
            exeCol.Add(DirectCast(Me.Items(order(i)).Clone, Items.Exercise))
        Next

        Me.ValueSets.Clear()
        Me.Items.Clear()
        Dim vs As PrimeNumbersValueSet

        For Each vs In vsCol
            Me.ValueSets.Add(DirectCast(vs.Clone(), PrimeNumbersValueSet))
        Next

        ' Exercises are rebuilt from the reordered value sets, so their ExerciseIndex values are
        ' renumbered from 0 in the new order.
        Me.CreateExercises()
        Me.CreateStructure()

    End Sub

    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        Dim vs As PrimeNumbersValueSet

        ' Writes the set element holding the General properties and the base content, then a
        ' ValueSets element with one child per value set; ReadElement expects this nesting.
        writer.WriteStartElement(ElementName, "http://www.example-publisher.example")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.example-publisher.example")

        For Each vs In Me.ValueSets
            writer = vs.WriteXml(writer)
        Next

        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function


    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim xIterator As XPathNodeIterator

            ' Takes the first ValueSets element at or below the current node and walks its child
            ' elements, one per value set, passing each one's own child elements to ReadXml.
            xIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.example-publisher.example", True)
            xIterator.MoveNext()
            xIterator = xIterator.Current.SelectChildren(XPathNodeType.Element)
            If xIterator.Count > 0 Then
                Dim vs As PrimeNumbersValueSet

                Do While xIterator.MoveNext
                    vs = New PrimeNumbersValueSet
                    Dim twoLevelIterator As XPathNodeIterator = xIterator.Current.SelectChildren(XPathNodeType.Element)

                    vs.ReadXml(twoLevelIterator)
                    ' Loaded value sets are appended in file order.
                    Me.ValueSets.Add(vs)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If Not item Is Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim c As PrimeNumbersExercise = TryCast(item, PrimeNumbersExercise)
                If Not c Is Nothing Then
                    ' After a successful edit, the answer-bank entry at this exercise's position
                    ' is replaced with its new solution; any other item, or an edit that returns
                    ' False, leads to False.
                    If c.Edit() = True Then
                        Me.AnswerBank.ChangeAnswerBank(c.ExerciseIndex, c.AcquireFormattedSolution)
                        Return True
                    End If
                End If

            End If
        End If

        Return False

    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone would share the value set collection, so it is replaced with a clone
        ' before the base class clones its own parts.
        Dim c As PrimeNumbers = DirectCast(Me.MemberwiseClone(), PrimeNumbers)

        c._valueSets = DirectCast(Me.ValueSets.Clone(), MyCollections.TCollection(Of PrimeNumbersValueSet))

        c = DirectCast(MyBase.Clone(c), PrimeNumbers)

        Return c
    End Function
End Class
