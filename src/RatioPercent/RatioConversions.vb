' Builds worksheet sets in which each exercise is a table of ratios, and each row shows one of its
' ratio, fraction, decimal or percent forms. GenerateNewData fills ValueSets with random ratios,
' one value set per exercise. SetSolutions then writes each row's text forms and SetOptions picks
' which form stays visible. CreateExercises and CreateStructure then wrap every value set in a
' RatioConversionsExercise and build its table. ValueSets and Items stay parallel by index, so
' anything that reorders or reloads the value sets must rebuild the exercises afterwards. Settings
' and value sets round-trip through WriteElement and ReadElement, while WriteOptions carries the
' settings only.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Fractions
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace RatioPercent

    Public Class RatioConversions
        Inherits ExerciseSet

#Region "Properties"
        ''' <summary>
        ''' Rows per exercise table: GenerateNewData runs its inner loop this many times for every
        ''' exercise.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 20})>
        Public Property NumberOfConversions As Integer = 10

        ''' <summary>
        ''' Which single value each row shows. SetOptions applies it on every generate and update,
        ''' and with Mixed each of those calls draws a fresh random column per row, so an update can
        ''' change which cells are visible.
        ''' </summary>
        <Browsable(True)>
        <PropertyValueDisplayedAs("Percent",
                                  "Decimal",
                                  "Fraction",
                                  "Ratio",
                                  "Mixed")>
        Public Property DisplayedValues() As RatioConversionsDisplayedValuesEnumeration =
            RatioConversionsDisplayedValuesEnumeration.Ratio

        ''' <summary>
        ''' One value set per exercise, in the same order as Items. Because the property is
        ''' read-only, Clone replaces its backing field with a deep copy.
        ''' </summary>
        Public ReadOnly Property ValueSets() As New TCollection(Of RatioConversionsValueSet)

        ''' <summary>
        ''' Sets the fraction each row is converted from: PartToWhole divides the first term by the
        ''' sum of both terms, PartToPart by the second term alone. Only SetSolutions reads it.
        ''' </summary>
        <Browsable(True)>
        <PropertyValueDisplayedAs("Part to Whole",
                                  "Part to Part")>
        Public Property RatioAs As RatioConversionsRatioAsEnumeration = RatioConversionsRatioAsEnumeration.PartToWhole

        ''' <summary>
        ''' Upper bound for the terms of each generated ratio; GenerateNewData draws the second term
        ''' between the low end and this value.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 99})>
        Public Property RangeHigh As Integer = 10

        ''' <summary>
        ''' Lower bound for both terms. Each validator checks its own bound alone, so this can
        ''' exceed RangeHigh; GenerateNewData passes it through CheckMinValue against the high end
        ''' before drawing.
        ''' </summary>
        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 99})>
        Public Property RangeLow As Integer = 1

        <Browsable(True)>
        <PropertyValueDisplayedAs("Normal",
                                  "Balanced")>
        Public Property Distribution As DistributionEnumeration = DistributionEnumeration.Balanced

        <Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {200, 1400})>
        Public Property TableWidth As Integer = 300

#End Region
#Region "Property Grid"
        ''' <summary>
        ''' Adds this set's settings to the property grid, bracketed by the shared entries from
        ''' GetInitialProperties and GetFinalProperties.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim collection As PropertyEnumerator = Nothing
            Dim prop As PropertyEnumerator = Nothing
            collection = GetInitialProperties(propGrid)
            prop = propGrid.AppendProperty(collection, 5, "Number of Conversions", Me, "NumberOfConversions", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ' NumberOfConversions is read only in GenerateNewData, so a change to it needs new
            ' data, matching the ExerciseSetGenerate tag.
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the number of conversions in each exercise. Range 1 to 20."

            prop = propGrid.AppendProperty(collection, 3, "Ratio As", Me, "RatioAs", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New PropertyRadioButtonLook
            ' Makes the row tall enough for one radio button per displayed choice: two for RatioAs
            ' and, below, five for DisplayedValues.
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
            prop.Property.Comment =
                "Determines whether ratio is a part-to-whole comparison (compare the first part to the whole) or a part-to-part comparison (compare the first part to the second part)."
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate


            prop = propGrid.AppendProperty(collection, 3, "Displayed Values", Me, "DisplayedValues", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New PropertyRadioButtonLook
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
            prop.Property.Comment = "Sets which values are provided in the table. "
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prop = propGrid.AppendProperty(collection, 1, "Values Range High", Me, "RangeHigh", "")
            prop.Property.Comment = "Sets the high end of the number value range. Valid values: 1 to 99"
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prop = propGrid.AppendProperty(collection, 1, "Values Range Low", Me, "RangeLow", "")
            prop.Property.Comment = "Sets the low end of the number value range. Valid values: 1 to 99"
            prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            prop = propGrid.AppendProperty(collection, 5, "Table Width", Me, "TableWidth", "")
            prop.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            prop.Property.Comment = "Sets the width of the conversion table in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 200 - 1400"
            ' Only this setting is tagged Refresh. TableWidth affects layout alone and reaches the
            ' tables through RefreshStructure without new data.
            prop.Property.Tag = PropertyTagEnumeration.Refresh

            GetFinalProperties(propGrid)
        End Sub
#End Region
#Region "Constructor"

        ''' <summary>
        ''' Defaults for a new set: two exercises, no answer bank, and the element name WriteElement
        ''' uses as the start tag.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            ElementName = "RatioPercent.RatioConversions"
            Name = "Ratio Conversions"
            NumberOfExercises = 2
            Instructions.Text = "Provide the conversions for each ratio."
            HasAnswerBank = False
        End Sub

#End Region
#Region "Public Overridable Methods"

        ''' <summary>
        ''' The order matters: SetSolutions and SetOptions fill the text and hidden flags on the new
        ''' rows before CreateExercises wraps them and CreateStructure passes them to each table.
        ''' The base call comes last, once Items exist.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            SetSolutions()
            SetOptions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' The value sets read from XML already carry their text and hidden flags, so nothing is
        ''' regenerated. Exercises and tables are rebuilt from them and formatted before the base
        ''' setup runs.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' After the base refresh, re-applies fonts, colours and TableWidth to every table and
        ''' recomputes sizes.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Recomputes the text forms and visible columns of the existing rows without drawing new
        ''' ratios. Each exercise holds the same value set object as ValueSets, so the rows it
        ''' points at are updated in place.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            SetSolutions()
            SetOptions()
            MyBase.ExerciseSetUpdate()
        End Sub
#End Region
#Region "Private Methods"

        ''' <summary>
        ''' Draws NumberOfConversions random ratios for each of NumberOfExercises value sets. The
        ''' second term comes from the low to high range and the first is drawn with low and that
        ''' second term as bounds. While tries remain, an exercise gets no repeated ratio and at
        ''' most one ratio with equal terms.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim valueSet As RatioConversionsValueSet
            Dim newValue As RatioValue

            Dim low As Integer = RangeLow
            Dim high As Integer = RangeHigh
            low = MyMath.Utilities.CheckMinValue(low, high)

            ' Generation replaces all earlier data and restarts the duplicate count.
            ValueSets.Clear()
            DuplicateCount = 0

            Dim tryCount As Integer
            Dim equivFlag As Boolean
            Dim numerator As Integer
            Dim denominator As Integer

            For i As Integer = 0 To NumberOfExercises - 1
                valueSet = New RatioConversionsValueSet
                ' Reset per exercise, so each table may contain one ratio whose terms are equal,
                ' such as 4:4.
                equivFlag = False

                For j As Integer = 0 To NumberOfConversions - 1
                    tryCount = 0

                    Do
                        newValue = New RatioValue

                        denominator = MyRandom.Next(low, high + 1)
                        numerator = MyRandom.Next(low, denominator + 1)

                        newValue.Fraction = New Fraction(numerator, denominator, 0)

                        ' A second equal-terms ratio in the same exercise is rejected. Continue Do
                        ' jumps to the Loop Until test, so the rejected draw still uses up a try.
                        If newValue.Fraction.Numerator = newValue.Fraction.Denominator Then
                            If Not equivFlag Then
                                equivFlag = True
                            Else
                                tryCount += 1
                                Continue Do
                            End If
                        End If

                        ' Duplicates are checked only within the current exercise, so the same
                        ' ratio may appear in different exercises.
                        If Not IsDuplicate(newValue, valueSet.RatioValues) Then
                            valueSet.RatioValues.Add(newValue)
                            Exit Do
                        Else
                            ' At the thousandth try a duplicate is kept instead and counted, which
                            ' turns ShowDuplicates on after the loops.
                            If tryCount = 1000 Then
                                valueSet.RatioValues.Add(newValue)
                                DuplicateCount += 1
                                Exit Do
                            End If
                        End If
                        tryCount += 1
                    Loop Until tryCount > 1000
                Next

                ValueSets.Add(valueSet)
            Next
            ' This method only sets ShowDuplicates; a later run that finds no duplicates does not
            ' clear it.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Scans the rows already in the set, matching when both the numerator and the denominator
        ''' are equal.
        ''' </summary>
        Private Shared Function IsDuplicate(ByVal ratioValue As RatioValue, ByVal ratioValues As TCollection(Of RatioValue)) As Boolean
            For i As Integer = 0 To ratioValues.Count - 1
                If ratioValues(i).Fraction.Numerator = ratioValue.Fraction.Numerator And ratioValues(i).Fraction.Denominator = ratioValue.Fraction.Denominator Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Applies DisplayedValues to every row; with Mixed, each call re-randomizes the visible
        ''' column.
        ''' </summary>
        Private Sub SetOptions()
            For Each valueSet As RatioConversionsValueSet In ValueSets
                valueSet.HideValues(DisplayedValues)
            Next
        End Sub

        ''' <summary>
        ''' Writes the index letter and the ratio, fraction, decimal and percent strings on every
        ''' row according to RatioAs.
        ''' </summary>
        Private Sub SetSolutions()
            For Each valueSet As RatioConversionsValueSet In ValueSets
                valueSet.CalculateSolution(RatioAs)
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds Items from ValueSets so item i wraps value set i and records i as its
        ''' ExerciseIndex, which EditItem passes to the answer bank.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()

            Dim newExercise As RatioConversionsExercise

            For i As Integer = 0 To ValueSets.Count - 1
                newExercise = New RatioConversionsExercise(ValueSets(i))
                newExercise.ExerciseIndex = i
                Items.Add(newExercise)
            Next

        End Sub

        ''' <summary>
        ''' Builds each exercise's table from its rows. CreateExercises must run first, since it
        ''' replaces Items.
        ''' </summary>
        Public Sub CreateStructure()
            For Each currentExercise As Exercise In Items
                currentExercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' The casts rely on Items holding only RatioConversionsExercise objects, as
        ''' CreateExercises builds it. Sizes are computed in a second pass, after every table has
        ''' been formatted, because CalculateDimensions reads each table's Height and Width.
        ''' </summary>
        Public Sub RefreshStructure()
            Dim ratioExercise As RatioConversionsExercise
            For Each currentItem As Item In Items
                ratioExercise = CType(currentItem, RatioConversionsExercise)
                ratioExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, TableWidth)
                ratioExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each currentItem As Item In Items
                ratioExercise = CType(currentItem, RatioConversionsExercise)
                ratioExercise.CalculateDimensions()
            Next
        End Sub

        ''' <summary>
        ''' Reorders the exercises by a scrambled index list. Value sets are cloned in the new order
        ''' and then cloned again back into ValueSets. Items is then rebuilt from them, so
        ''' ExerciseIndex follows the new positions and each exercise gets a fresh table.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim scrambledValueSets As New TCollection(Of RatioConversionsValueSet)
            Dim scrambledItems As New ItemCollection

            Dim scrambledValueSet As RatioConversionsValueSet

            Dim indexes As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

            For i As Integer = 0 To ValueSets.Count - 1
                scrambledValueSets.Add(CType(ValueSets(indexes.Item(i)).Clone, RatioConversionsValueSet))
                scrambledItems.Add(CType(Items(indexes.Item(i)).Clone, Exercise))
            Next

            ValueSets.Clear()
            Items.Clear()

            For Each scrambledValueSet In scrambledValueSets
                ValueSets.Add(CType(scrambledValueSet.Clone, RatioConversionsValueSet))
            Next

            CreateExercises()
            CreateStructure()
        End Sub
#End Region
#Region "XML"

        ''' <summary>
        ''' Writes the settings, the base content and then a ValueSets element with one child per
        ''' value set, all inside an element named by ElementName. ReadElement expects this order
        ''' and nesting.
        ''' </summary>
        Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As RatioConversionsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Options carry only the settings and the base options, not the generated value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' Mirrors WriteElement: settings first, then the base content, then one
        ''' RatioConversionsValueSet for each child of the first ValueSets descendant. Sets read
        ''' here are appended to ValueSets without clearing it.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then

                XmlUtilities.ReadProperties(iterator, Me, "General")

                MyBase.ReadElement(iterator)

                Dim iterator1 As XPathNodeIterator =
                        iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                iterator1.MoveNext()
                Dim iterator2 As XPathNodeIterator = iterator1.Current.SelectChildren(XPathNodeType.Element)
                Dim valueSet As RatioConversionsValueSet
                If iterator2.Count > 0 Then
                    While iterator2.MoveNext()
                        valueSet = New RatioConversionsValueSet
                        ' Each set gets an iterator over its valueSet element's children, which
                        ' RatioConversionsValueSet.WriteXml writes as a ratioValuesCollection
                        ' element.
                        valueSet.ReadXml(iterator2.Current.SelectChildren(XPathNodeType.Element))
                        ValueSets.Add(valueSet)
                    End While
                End If

            End If
        End Sub

        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then

                XmlUtilities.ReadProperties(iterator, Me, "General")

                MyBase.ReadOptions(iterator)
            End If
        End Sub
#End Region
#Region "Interface"

        ''' <summary>
        ''' Returns True only when the exercise's editor reports a change, after which its solution
        ''' replaces that exercise's answer bank entry. RatioConversionsExercise.Edit only shows a
        ''' message and returns False, so for these exercises this returns False.
        ''' </summary>
        Public Overrides Function EditItem(item As Item) As Boolean
            If item Is Nothing Then Return False
            If item.ItemType <> ItemTypeEnumeration.Exercise Then Return False
            Dim ratioExercise As RatioConversionsExercise = TryCast(item, RatioConversionsExercise)
            If ratioExercise Is Nothing Then Return False

            If ratioExercise.Edit Then
                AnswerBank.ChangeAnswerBank(ratioExercise.ExerciseIndex, ratioExercise.AcquireFormattedSolution)
                Return True
            End If

            Return False
        End Function
#End Region
#Region "Cloning"

        ''' <summary>
        ''' MemberwiseClone alone would share ValueSets with the original. The collection is
        ''' replaced with a clone holding its own rows before the base class finishes the copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As RatioConversions = CType(MemberwiseClone(), RatioConversions)
            copy._ValueSets = CType(ValueSets.Clone, TCollection(Of RatioConversionsValueSet))
            copy = CType(MyBase.Clone(copy), RatioConversions)
            Return copy
        End Function
#End Region

    End Class

End Namespace
