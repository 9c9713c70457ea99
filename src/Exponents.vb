' Generates, stores and lays out a worksheet set of exponent exercises, each pairing a random base
' with an exponent taken from a list the user can edit. GenerateNewData fills ValueSets,
' SetSolutions decides how negative bases are displayed and computes each answer, CreateExercises
' wraps every value set in an ExponentsExercise, and CreateStructure and RefreshStructure build
' and format the drawn parts. ValueSets is the state that persists: WriteElement saves it to XML
' and ReadElement reloads it. After a reload, SetupAfterOpen rebuilds the exercises without
' drawing new numbers. Shuffle and EditItem reorder or change the set while keeping answers and
' exercise indexes aligned.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Linq
Imports System.Globalization
Imports System.Resources
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports VisualHint.SmartPropertyGrid

Public Class Exponents
    Inherits ExerciseSet

    ''' <summary>
    ''' Holds one base/exponent pair per exercise, in exercise order; entry i here is the one
    ''' CreateExercises wraps as the exercise with ExerciseIndex i.
    ''' </summary>
    Private _valueSets As New TCollection(Of ExponentsValueSet)
    Public ReadOnly Property ValueSets As TCollection(Of ExponentsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Defaults to the text "2"; Utilities.GetExponents turns this text into the list that
    ''' GenerateNewData walks through.
    ''' </summary>
    Private _exponents As String = CStr(2)
    <Browsable(True)>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <Editor(GetType(Properties.Editors.EditorExponents2), GetType(UITypeEditor))>
    Public Property Exponents As String
        Get
            Return _exponents
        End Get
        Set(value As String)
            _exponents = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound for the base, limited to -999..999 like RangeLow; the defaults give 1 to 99
    ''' before GenerateNewData passes both bounds through Utilities.CheckMinValue.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to Utilities.GetDistributedRandomInteger, along with the ranges built by
    ''' Utilities.SetRanges, to choose how bases spread across the range.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property


    ''' <summary>
    ''' Consulted only for negative bases in SetSolutions; with Random, the choice is made
    ''' separately for each value set.
    ''' </summary>
    Private _encloseNegatives As EncloseNegativesEnumeration = EncloseNegativesEnumeration.All
    <Browsable(True)>
    <PropertyValueDisplayedAs("None", "All", "Random")>
    Public Property EncloseNegatives As EncloseNegativesEnumeration
        Get
            Return _encloseNegatives
        End Get
        Set(value As EncloseNegativesEnumeration)
            _encloseNegatives = value
        End Set
    End Property

    ''' <summary>
    ''' Adds this set's five generation options to the grid, between the shared leading and trailing
    ''' properties from GetInitialProperties and GetFinalProperties.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim propertyEnumerator As PropertyEnumerator = GetInitialProperties(propGrid)
        ' Builds the range text from the same -999 and 999 bounds that the validators use,
        ' formatted for the current culture, for example "-999 to 999".
        Dim rangeText As String = (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & 999.ToString("N0", CultureInfo.CurrentCulture)
        Dim property1 As PropertyEnumerator

        'exponents
        property1 = propGrid.AppendProperty(propertyEnumerator, 1, "Exponents", Me, "Exponents", "")
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        property1.Property.Comment = "Sets the number of exponents."

        'range high
        property1 = propGrid.AppendProperty(propertyEnumerator, 1, "Base Range High", Me, "RangeHigh", "")
        property1.Property.Comment = "Sets the high end of the value range for the base. Valid values: " & rangeText
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'range low
        property1 = propGrid.AppendProperty(propertyEnumerator, 1, "Base Range Low", Me, "RangeLow", "")
        property1.Property.Comment = "Sets the low end of the value range for the base. Valid values: " & rangeText
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'distribution
        property1 = propGrid.AppendProperty(propertyEnumerator, 3, "Distribution", Me, "Distribution", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property1.Property.Value.Look = New PropertyRadioButtonLook
        ' Row height grows with the number of radio options; Distribution has two, as listed by
        ' its PropertyValueDisplayedAs attribute.
        property1.Property.HeightMultiplier = property1.Property.Value.GetDisplayedValues.Length
        property1.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'enclose negatives
        property1 = propGrid.AppendProperty(propertyEnumerator, 3, "Enclose Negative Values", Me, "EncloseNegatives", "")
        property1.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        property1.Property.Value.Look = New PropertyRadioButtonLook
        ' Three options here, None, All and Random, so the property takes three rows.
        property1.Property.HeightMultiplier = property1.Property.Value.GetDisplayedValues.Length
        property1.Property.Comment = "Determines whether negative base numbers will be enclosed in parentheses."
        property1.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()

        ElementName = "Exponents"
        Name = "Exponents"
        Instructions.Text = "Convert the values."
        ' Enables the answer bank that EditItem updates when an exercise is changed.
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Full regeneration: new numbers first, then answers, then exercise objects and their parts;
    ''' each step reads what the previous step produced.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Runs after loading, when ReadElement has already filled ValueSets, so no new numbers are
    ''' drawn; RefreshStructure applies fonts and sizes before the base setup uses the width.
    ''' Because SetSolutions runs again, each negative base gets a fresh random choice when
    ''' EncloseNegatives is Random.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub GenerateNewData()
        Dim valueSet As ExponentsValueSet
        Dim base As Integer
        Dim exponentsRangeLow As Integer = RangeLow
        Dim exponentsRangeHigh As Integer = RangeHigh
        Dim currentValue As Integer
        Dim duplicate As Boolean
        Dim exponent As Integer
        Dim index As Integer = 0
        ' Requests 100 exponents; index walks this array in order and wraps back to the first
        ' entry after the hundredth.
        Dim exponentsList As Integer() = Utilities.GetExponents(Exponents, 100) 'call function to select random exponents from list

        'select random exponent from list
        'loop through entire list
        'when end of list is reached it starts with the first exponent in list

        exponentsRangeLow = Utilities.CheckMinValue(exponentsRangeLow, exponentsRangeHigh)
        ' Computed once for the adjusted bounds and handed to every GetDistributedRandomInteger
        ' call below.
        Dim distributedRanges As TCollection(Of DigitRange) = Utilities.SetRanges(exponentsRangeLow, exponentsRangeHigh)

        ' Regeneration replaces all earlier value sets and restarts the duplicate tally.
        ValueSets.Clear()
        DuplicateCount = 0

        ' Each exercise gets up to 1,001 attempts, with currentValue running from 0 through 1000,
        ' to find a base/exponent pair not used by an earlier exercise.
        For i As Integer = 0 To NumberOfExercises - 1
            currentValue = 0  'set current value back to zero

            Do
                base = Utilities.GetDistributedRandomInteger(exponentsRangeLow, exponentsRangeHigh, Distribution, distributedRanges)
                ' Every attempt, including a rejected one, takes the next exponent, so a retry
                ' pairs a new base with the following list entry.
                exponent = exponentsList(index)
                index = index + 1
                If index = 100 Then
                    index = 0
                End If

                ' Compares only against exercises 0 to i-1; for the first exercise the loop body
                ' never runs and duplicate keeps its initial False.
                For j As Integer = 0 To i - 1
                    If base = ValueSets(j).Base And exponent = ValueSets(j).Exponent Then
                        duplicate = True
                        Exit For
                    Else
                        duplicate = False
                    End If
                Next

                If Not duplicate Then
                    valueSet = New ExponentsValueSet
                    valueSet.Base = base
                    valueSet.Exponent = exponent
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    ' On the last attempt a duplicate is accepted and counted, and currentValue
                    ' then becomes 1001, which ends the Do loop. For example, if every base drawn
                    ' is 3 and every exponent is 2, the second exercise repeats (3, 2) on every
                    ' attempt and is added here with DuplicateCount 1.
                    If currentValue = 1000 Then
                        valueSet = New ExponentsValueSet
                        valueSet.Base = base
                        valueSet.Exponent = exponent
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If

                currentValue += 1

            Loop While currentValue <= 1000

        Next

        ' ShowDuplicates is set only when at least one pair was forced in; a run with no
        ' duplicates leaves its earlier value unchanged.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    Public Overrides Sub ExerciseSetUpdate()

        MyBase.ExerciseSetUpdate()

    End Sub

    ''' <summary>
    ''' Decides how each negative base is displayed, then recomputes every answer; non-negative
    ''' bases keep whatever EncloseNegativeValues they already have.
    ''' </summary>
    Private Sub SetSolutions()
        Dim randomNumber As New Random
        For Each valueSet As ExponentsValueSet In ValueSets
            If valueSet.Base < 0 Then
                Select Case EncloseNegatives
                    Case EncloseNegativesEnumeration.None
                        valueSet.EncloseNegativeValues = False
                    Case EncloseNegativesEnumeration.All
                        'if negative enclose all negatives in parenthesis
                        valueSet.EncloseNegativeValues = True
                    ' A single Random instance serves the whole loop, so each negative base gets
                    ' its own coin flip.
                    Case EncloseNegativesEnumeration.Random
                        'get random number between zero and one
                        'if zero do not enclose the negative in parenthesis
                        'if one enclose the negative in parenthesis
                        If randomNumber.Next(2) = 0 Then
                            valueSet.EncloseNegativeValues = False
                        Else
                            valueSet.EncloseNegativeValues = True
                        End If
                End Select
            End If
            ' Runs for every value set, negative or not, after its display flag is settled.
            valueSet.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items from scratch, so item i wraps ValueSets(i) and carries index i for later
    ''' answer-bank updates.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1

            Dim exercise As New ExponentsExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Builds the labels and answer line of each exercise; this must follow CreateExercises, and
    ''' the parts have no text, fonts or sizes until RefreshStructure runs.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exerciseItem As Exercise In Items
            exerciseItem.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Order matters: labels get text and fonts first so CalculateDimensions can measure them, and
    ''' answer-line options come after. The loop casts every item to ExponentsExercise.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As ExponentsExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Reorders the value sets by a random permutation from GetScrambledIntegers, then rebuilds the
    ''' exercises so their indexes follow the new order. For instance, with three sets and the
    ''' permutation 2, 0, 1, the new first set is a copy of the old third.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambledValueSets As New TCollection(Of ExponentsValueSet)
        Dim scrambledExercises As New ItemCollection
        Dim scrambledIndexes As TCollection(Of Integer) = Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            scrambledValueSets.Add(CType(ValueSets(scrambledIndexes(i)).Clone, ExponentsValueSet))
            scrambledExercises.Add(CType(Items(scrambledIndexes(i)).Clone, Exercise))
        Next

        ValueSets.Clear()
        Items.Clear()

        For Each valueSet As ExponentsValueSet In scrambledValueSets
            ' Clones again while copying back, so ValueSets holds objects separate from the
            ' temporary scrambled list.
            ValueSets.Add(CType(valueSet.Clone, ExponentsValueSet))
        Next

        CreateExercises()
        CreateStructure()
    End Sub

    ''' <summary>
    ''' Writes an element named by ElementName holding the General properties, then the base class
    ''' content, then a ValueSets element with one child per value set; ReadElement reads this same
    ''' layout.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As ExponentsValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        ' The first end closes ValueSets and the second closes the outer set element.
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Saves only the settings and not the value sets, matching what ReadOptions reads back.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Loads the settings and base content, then appends one value set per child element of the
    ''' first ValueSets descendant; existing entries are not cleared first. A Nothing iterator
    ''' leaves the set untouched.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim selectValueSets As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        selectValueSets.MoveNext()
        ' Moves to the element children of ValueSets; each child is one value set, and its own
        ' children go to ReadXml.
        selectValueSets = selectValueSets.Current.SelectChildren(XPathNodeType.Element)

        If selectValueSets.Count > 0 Then
            Do While selectValueSets.MoveNext()
                Dim valueSet As New ExponentsValueSet
                Dim selectValues As XPathNodeIterator = selectValueSets.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(selectValues)
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when the item is an ExponentsExercise whose edit dialog was confirmed with
    ''' both fields filled; the answer bank entry at that exercise's index then gets the new
    ''' formatted solution. Anything else, including Nothing or a cancelled dialog, returns False.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean
        If item Is Nothing Then Return False

        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As ExponentsExercise = TryCast(item, ExponentsExercise)
            If exercise IsNot Nothing Then
                If exercise.Edit Then
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so the copy gets its own cloned value-set
    ''' collection before it passes through the base Clone overload.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clone1 As Exponents

        clone1 = CType(MemberwiseClone(), Exponents)
        clone1._valueSets = CType(ValueSets.Clone, TCollection(Of ExponentsValueSet))
        clone1 = CType(Clone(clone1), Exponents)

        Return clone1
    End Function

End Class
