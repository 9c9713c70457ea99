Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Properties

Namespace Fractions

    ''' <summary>
    ''' A set of fraction and decimal conversion exercises. The generated fractions are kept as
    ''' ValueSets, and ValueSets are what get saved and reloaded.
    ''' </summary>
    Public Class FractionsDecimals
        Inherits DocData.ExerciseSet

#Region "Private Variables"
        Private myFractions As New TCollection(Of Fraction)
        Private _valueSets As New TCollection(Of FractionsDecimalsValueSet)
#End Region

#Region "Public Properties"
        Public ReadOnly Property ValueSets() As TCollection(Of FractionsDecimalsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        <Browsable(True),
         VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Fraction to Decimal", "Decimal to Fraction", "Mixed")>
        Public Property Conversion() As ConversionType = ConversionType.FractionToDecimal

        <Browsable(True),
         System.ComponentModel.TypeConverter(GetType(TypeConverters.ConverterGeneric)),
         System.ComponentModel.Editor(GetType(Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor))>
        Public Property Denominators As String = "3|4|5|6|8"

        <Browsable(True),
         VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
        Public Property LowestTerms() As Boolean

        <Browsable(True),
          VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
        Public Property IncludeCardinal() As Boolean

        ''' <summary>
        ''' RangeHigh and RangeLow are validated only one at a time (1 to 99). GenerateNewData
        ''' passes both through Utilities.CheckMinValue before using them.
        ''' </summary>
        <System.ComponentModel.Browsable(True),
          VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)>
        Public Property RangeHigh() As Integer = 9

        <System.ComponentModel.Browsable(True),
         VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99)>
        Public Property RangeLow() As Integer = 1

#End Region

#Region "Public Methods"

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim parentElement As PropertyEnumerator = Nothing
            Dim parentCategory As PropertyEnumerator = Nothing
            Dim member As PropertyEnumerator = Nothing

            ' load General Property Grid
            parentElement = MyBase.GetInitialProperties(propGrid)

            ' conversion
            member = propGrid.AppendProperty(parentElement, 3, "Conversion", Me, "Conversion", "")
            member.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            member.Property.Value.Look = New PropertyRadioButtonLook
            ' One row for each displayed value, so each radio button option gets its own line.
            member.Property.HeightMultiplier = member.Property.Value.GetDisplayedValues().Length
            member.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            member.Property.Comment = "Sets the conversion type."

            member = propGrid.AppendProperty(parentElement, 1, "Denominators", Me, "Denominators", "")
            member.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            member.Property.Comment = "Sets the possible denominator values."

            ' answers in lowest terms
            member = propGrid.AppendProperty(parentElement, 2, "Answers in Lowest Terms", Me, "LowestTerms", "")
            member.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            member.Property.Value.Look = New PropertyCheckboxLook
            member.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            member.Property.Comment = "Specifies whether answers are in lowest terms when converting from decimals to fractions. Has no effect when task is converting fractions to decimals."

            ' Cardinal Numbers(s)
            parentCategory = propGrid.AppendSubCategory(parentElement, 1, "Cardinal Numbers")

            ' include cardinal numbers
            member = propGrid.AppendProperty(parentCategory, 2, "Include Cardinal Numbers", Me, "IncludeCardinal", "")
            member.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            member.Property.Value.Look = New PropertyCheckboxLook
            member.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            member.Property.Comment = "Specifies whether cardinal (whole) numbers are included in the questions."

            ' range high
            member = propGrid.AppendProperty(parentCategory, 1, "Range High", Me, "RangeHigh", "")
            member.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
            member.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' range low
            member = propGrid.AppendProperty(parentCategory, 1, "Range Low", Me, "RangeLow", "")
            member.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
            member.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            ' load Final Property Grid
            GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            ' sets the hierarchical element name
            ElementName = "Fractions.FractionsDecimals"

            ' restrict constraints, specific to title
            Name = "Fractions and Decimals"
            Instructions.Text = "Convert."

            ' use Answer bank
            HasAnswerBank = True

        End Sub

        ''' <summary>
        ''' The order matters: fractions, then ValueSets from them, then exercises from the
        ''' ValueSets, then their structure. Each step reads what the step before built.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            ' generates the minimal amount of information necessary to recreate the exercise.

            ' generate the data and ValueSets array based on the current settings
            GenerateNewData()

            ' generate the individual exercises from the constraints and ValueSets
            CreateValueSets()
            CreateExercises()
            CreateStructure()

            ' call the base method
            MyBase.ExerciseSetGenerate()

        End Sub

        ''' <summary>
        ''' ValueSets were already read by ReadElement, so no new data is generated. The exercises
        ''' are rebuilt from the stored values and the opened worksheet keeps its questions.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' called after opening a file.
            ' It is invoked after ReadElement and ReadOptions methods are called, the structure is created, 
            ' and each Exercise is updated with changes in the Appearance, such as the font and the colors. 

            CreateExercises()
            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()

            ' refresh the view
            MyBase.Refresh()

            ' refresh specific structure components
            RefreshStructure()

        End Sub


        ''' <summary>
        ''' Each exercise gets up to 1001 attempts to find a fraction not already in the set. If
        ''' every attempt is a duplicate, the last one is added anyway and counted in
        ''' DuplicateCount.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            ' generates a set of fractions from the chosen denominators
            ' create values in such a manner that there are no duplicates

            Dim denominator As Integer
            Dim numerator As Integer
            Dim cardinal As Integer
            Dim fraction As Fraction
            Dim done As Boolean

            ' set range valid and denominators array
            Dim range1 As Integer = RangeLow
            Dim range2 As Integer = RangeHigh
            range1 = Utilities.CheckMinValue(range1, range2)
            Dim denominatorValues As Integer() = Utilities.GetRandomIntegerArray(Denominators, 200)

            ' clear the values in the collection
            myFractions.Clear()

            ' set the duplicate count
            DuplicateCount = 0


            ' set the numbers
            For exerciseNumber As Integer = 0 To NumberOfExercises - 1

                ' Exactly one fraction is added per exercise, so myFractions always holds
                ' exerciseNumber entries when the duplicate check runs.
                For i As Integer = 0 To 1000
                    ' get the fraction
                    denominator = denominatorValues(Utilities.GetRandomCounter200)
                    If Conversion = ConversionType.FractionToDecimal Then
                        numerator = MyRandom.Next(1, denominator)
                    Else
                        numerator = MyRandom.Next(1, denominator)
                    End If

                    If IncludeCardinal Then
                        cardinal = MyRandom.Next(range1, range2 + 1)
                    Else
                        cardinal = 0
                    End If
                    fraction = New Fraction(numerator, denominator, cardinal)
                    ' Reducing before the duplicate check means the check sees the reduced form.
                    ' Mixed sets are not reduced here, even when LowestTerms is on.
                    If Conversion = ConversionType.DecimalToFraction AndAlso LowestTerms Then fraction.Normalize(True)

                    ' see if there is a duplicate fraction
                    For j As Integer = 0 To exerciseNumber - 1

                        If fraction = myFractions(j) Then
                            done = True
                            Exit For
                        Else
                            done = False
                        End If
                    Next

                    If Not done Then
                        myFractions.Add(fraction)
                        Exit For

                    Else
                        ' could not generate a score that wasn't a duplicate
                        ' if this is the last try, add it and increment the duplicate count

                        ' duplicate
                        If i = 1000 Then
                            myFractions.Add(fraction)
                            DuplicateCount += 1
                        End If
                    End If

                Next
            Next

            ' ShowDuplicates is only ever set to True here, never cleared.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If

        End Sub

        Private Sub CreateValueSets()
            ' creates all of the ValueSets for the collection

            ValueSets.Clear()

            Dim valueSet As FractionsDecimalsValueSet

            ' One value set is created for each fraction, in the same order.
            For Each item As Fraction In myFractions
                ' create the set for each fraction
                valueSet = New FractionsDecimalsValueSet
                valueSet.Fraction = item

                Select Case Conversion
                    Case ConversionType.FractionToDecimal
                        valueSet.FractionToDecimal = True
                    Case ConversionType.DecimalToFraction
                        valueSet.FractionToDecimal = False
                    Case ConversionType.Mixed
                        ' CBool(0) is False and CBool(1) is True, so each Mixed exercise picks its
                        ' direction independently.
                        valueSet.FractionToDecimal = CBool(MyRandom.Next(2))
                End Select

                valueSet.CalculateSolution()
                ValueSets.Add(valueSet)
            Next

        End Sub


        ''' <summary>
        ''' ExerciseIndex records the position in ValueSets. EditItem uses it to update the answer
        ''' bank entry.
        ''' </summary>
        Public Sub CreateExercises()
            ' clears the exercises and recreates them
            ' note: does not fully create the structure within the exercise

            ' clear the existing exercises
            Items.Clear()

            Dim counter As Integer
            Dim exercise As FractionsDecimalsExercise

            For counter = 0 To ValueSets.Count - 1
                exercise = New FractionsDecimalsExercise(ValueSets(counter))
                exercise.ExerciseIndex = counter
                Items.Add(exercise)
            Next
        End Sub

        Private Sub CreateStructure()
            ' create the structure within the exercise
            For Each exercise As Items.Exercise In Items
                exercise.CreateStructure()
            Next
        End Sub


        ''' <summary>
        ''' The order matters: fonts and colors first, then the shared answer line width, then
        ''' measuring. Measuring depends on the fonts just set.
        ''' </summary>
        Private Sub RefreshStructure()
            ' refreshes the structure within the exercises, by changing color or font

            ' refresh the fraction font and color
            Dim font As Font = Appearance.MyFont
            ' The reduced font is 70% of the main size. For example, 12 pt gives 8.4 pt.
            Dim fractionFont As Single = CSng(font.Size * 0.7)
            Dim fractionReducedFont As New Font(font.FontFamily, fractionFont, font.Style)

            ' refresh each item

            For Each exercise As FractionsDecimalsExercise In Items
                exercise.RefreshStructureFormat(font, fractionReducedFont, Appearance.MyColor, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            ' set the answer lines
            SetAnswerLines()

            ' refresh the layout
            For Each exercise As FractionsDecimalsExercise In Items
                exercise.CalculateDimensions()
            Next

            ' Disposed only after every exercise has been measured with it.
            fractionReducedFont.Dispose()

        End Sub

        ''' <summary>
        ''' Two passes: first find the widest answer label, then give every exercise that same width
        ''' so all lines are equally long. With no items the width stays 0.
        ''' </summary>
        Private Sub SetAnswerLines()
            ' set the answer line width
            Dim defaultAnswerLineWidth As Integer
            Dim answerLineWidth As Integer

            For Each exercise As Items.Exercise In Items
                answerLineWidth = exercise.AcquireAnswerLabelWidth
                If answerLineWidth > defaultAnswerLineWidth Then defaultAnswerLineWidth = answerLineWidth
            Next

            ' set the default answer line width to the maximum answer line width found
            ' also set the answer line options

            For Each exercise As Items.Exercise In Items
                exercise.AnswerLineWidth = defaultAnswerLineWidth
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        ''' <summary>
        ''' The same scrambled index is used for ValueSets and Items, so value set i still belongs
        ''' to exercise i after the shuffle.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim newValueSets As New TCollection(Of FractionsDecimalsValueSet)
            Dim newExercises As New Items.ItemCollection
            Dim scrambledIntegers As TCollection(Of Integer)
            Dim newValueSet As FractionsDecimalsValueSet
            scrambledIntegers = Utilities.GetScrambledIntegers(ValueSets.Count)

            ' create a collection of ValueSets and exercises of scrambled order
            For index As Integer = 0 To ValueSets.Count - 1
                newValueSets.Add(CType(ValueSets(scrambledIntegers(index)).Clone(), FractionsDecimalsValueSet))
                newExercises.Add(CType(Items(scrambledIntegers(index)).Clone(), Items.Exercise))
            Next

            ' clear the existing ValueSets and exercises
            ValueSets.Clear()
            Items.Clear()

            ' copy them back into the original collection
            For Each newValueSet In newValueSets
                ValueSets.Add(CType(newValueSet.Clone(), FractionsDecimalsValueSet))
            Next

            ' rebuild the exercises from the shuffled value sets
            CreateExercises()
            CreateStructure()

        End Sub

#End Region

#Region "Read and Write Xml"
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' Writes the object's element information. Values are inserted between element tags.

            ' Arguments
            ' writer - The XmlTextWriter stream.

            ' Throw an exception if writer is Nothing.
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' write the element
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            ' write the ValueSets
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each valueSet As FractionsDecimalsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            ' End of Element
            writer.WriteEndElement()
            Return writer
        End Function

        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' Writes the objects options information. Values are inserted between element tags.

            ' Arguments
            ' writer - The XmlTextWriter stream.

            ' Throw an exception if writer is Nothing.
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function


        ''' <summary>
        ''' The value sets read here are appended. The collection is not cleared first.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            ' Reads elemental information from the XPathNodeIterator object.

            ' Arguments
            ' iterator - The XPathNodeIterator that stores the object's elemental data.

            If (iterator IsNot Nothing) Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadElement(iterator)

                ' get the ValueSets
                Dim localIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                localIterator.MoveNext()

                ' get all of the data from the ValueSets
                localIterator = localIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                If localIterator.Count > 0 Then
                    Dim valueSet As FractionsDecimalsValueSet
                    Do While localIterator.MoveNext()
                        valueSet = New FractionsDecimalsValueSet
                        Dim innerIterator As Xml.XPath.XPathNodeIterator = localIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                        valueSet.ReadXml(innerIterator)
                        ValueSets.Add(valueSet)

                    Loop
                End If
            End If

        End Sub


        Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            ' Reads options information from the XPathNodeIterator object.

            ' Arguments
            ' iterator - The XPathNodeIterator that stores the object's elemental data.

            If (iterator IsNot Nothing) Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If

        End Sub
#End Region

        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            ' Returns the boolean value that indicates whether the item editor is invoked properly.
            Dim exercise As FractionsDecimalsExercise
            If item IsNot Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    exercise = TryCast(item, FractionsDecimalsExercise)
                    If exercise IsNot Nothing Then
                        If exercise.Edit() Then
                            ' Keeps the answer bank entry at this index in step with the edited
                            ' solution.
                            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Function

#Region "ICloneable"


        Public Overrides Function Clone() As Object

            ' manually clone each field on the class
            Dim fractionDecimals As FractionsDecimals = CType(MyBase.MemberwiseClone(), FractionsDecimals)
            ' Gives the clone its own ValueSets collection instead of sharing the original's.
            fractionDecimals._valueSets = CType(ValueSets.Clone(), TCollection(Of FractionsDecimalsValueSet))
            fractionDecimals = CType(Clone(fractionDecimals), FractionsDecimals)

            Return fractionDecimals


        End Function


#End Region

    End Class

End Namespace
