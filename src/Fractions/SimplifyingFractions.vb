' Builds a set of fraction-simplification exercises from settings that the user edits in a
' property grid. Generation fills a private list of Fraction values. CreateExercises turns that
' list into one exercise per fraction, and CreateStructure and RefreshStructure then build and lay
' those exercises out. The same list is written to and read from XML, rebuilt into exercises after
' a file is opened, updated when an exercise is edited, and given its own copy on clone. Generate,
' refresh and open each run these steps in a fixed order before passing on to the base class.
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Exercises
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Utilities
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Display
Imports ZallaLor.MathResourceStudio6.Display.MyPrint
Imports ZallaLor.MathResourceStudio6.Display.MyGraphics

Namespace Fractions

    Public Class SimplifyingFractions

        Inherits ExerciseSet


#Region " Declarations "

        ''' <summary>
        ''' Fractions behind the exercises, in exercise order; an exercise's ExerciseIndex is its
        ''' position here.
        ''' </summary>
        Private Fractions As TCollection(Of Fraction) = New TCollection(Of Fraction)

        ''' <summary>
        ''' Format flags are combined by adding: 1 is proper, 2 is improper and 4 is improper with
        ''' no remainder, as decoded in GetSelectedFractionFormats.
        ''' </summary>
        Private _include As FractionFormatEnumerations = FractionFormatEnumerations.Proper
        ''' <summary>
        ''' Denominator choices are separated by "|" and turned into a random array in
        ''' GenerateNewData.
        ''' </summary>
        Private _denominators As String = "3|4|5|6|8"
        ''' <summary>
        ''' When set, each base fraction is scaled by a random factor so that it can be reduced.
        ''' </summary>
        Private _equivalentFractions As Boolean = True
        ''' <summary>
        ''' RangeHigh and RangeLow bound the random factor used for equivalent fractions and for the
        ''' whole part of improper fractions.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        Private _rangeLow As Integer = 1

#End Region


#Region " Properties "

        ''' <summary>
        ''' The format is shown as checkboxes, one per option, so that several formats can be
        ''' combined into one value.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs(New String() {"Proper Fractions", "Improper Fractions", "Improper Fractions - No Remainder"})>
        Public Property FractionFormatOptions As FractionFormatEnumerations
            Get
                Return _include
            End Get

            Set(value As FractionFormatEnumerations)
                _include = value
            End Set
        End Property


        <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDenominators), GetType(UITypeEditor))>
        Public Property Denominators() As String
            Get
                Return _denominators
            End Get

            Set(value As String)
                _denominators = value
            End Set
        End Property


        <Browsable(True), PropertyValueDisplayedAs(New String() {"", ""})>
        Public Property EquivalentFractions As Boolean
            Get
                Return _equivalentFractions
            End Get

            Set(ByVal value As Boolean)
                _equivalentFractions = value
            End Set
        End Property


        ''' <summary>
        ''' The grid validator keeps entries between 1 and 99.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
        Public Property RangeHigh As Integer
            Get
                Return _rangeHigh
            End Get

            Set(value As Integer)
                _rangeHigh = value
            End Set
        End Property


        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
        Public Property RangeLow As Integer
            Get
                Return _rangeLow
            End Get

            Set(value As Integer)
                _rangeLow = value
            End Set
        End Property

#End Region


#Region " Methods "

        ''' <summary>
        ''' Adds this set's options between the base class's leading and trailing grid properties,
        ''' and tags each one ExerciseSetGenerate.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim initialParent As PropertyEnumerator = Nothing
            Dim parent As PropertyEnumerator = Nothing

            initialParent = GetInitialProperties(propGrid)

            'Exercise Set Parameters
            parent = propGrid.AppendProperty(initialParent, 2, "Fraction Formats", Me, "FractionFormatOptions", "")
            parent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            parent.Property.Value.Look = New PropertyCheckboxLook() 'Needed to override PropertyValueDisplayedAsAttribute
            ' Row height grows with the number of displayed options, so each checkbox gets its own
            ' row.
            parent.Property.HeightMultiplier = parent.Property.Value.GetDisplayedValues.Length
            parent.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            parent.Property.Comment = "Sets optional fraction formats. NOTE: If no fraction formats are selected, the activity will default to proper fractions."

            parent = propGrid.AppendProperty(initialParent, 1, "Denominators", Me, "Denominators", "")
            parent.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            parent.Property.Comment = "Sets the possible denominator values."

            parent = propGrid.AppendProperty(initialParent, 2, "Equivalent Fractions", Me, "EquivalentFractions", "")
            parent.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            parent.Property.Value.Look = New PropertyCheckboxLook() 'Needed to override PropertyValueDisplayedAsAttribute
            parent.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            parent.Property.Comment = "Determines whether equivalent fractions are generated based on the selected denominators."

            ' Both range bounds are grouped under one subcategory.
            parent = propGrid.AppendSubCategory(initialParent, 1, "Whole Number Values")
            Dim child As PropertyEnumerator = Nothing
            child = propGrid.AppendProperty(parent, 1, "Range High", Me, "RangeHigh", "")
            child.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
            child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            child = propGrid.AppendProperty(parent, 1, "Range Low", Me, "RangeLow", "")
            child.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
            child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            GetFinalProperties(propGrid)
        End Sub


        ''' <summary>
        ''' ElementName is the XML element used by WriteElement, and HasAnswerBank enables the
        ''' answer bank that EditItem updates.
        ''' </summary>
        Public Sub New()

            ElementName = "Fractions.SimplifyingFractions"
            Name = "Simplifying Fractions"
            Instructions.Text = "Simplify the fractions."
            HasAnswerBank = True

        End Sub


        ''' <summary>
        ''' Order matters: fractions must exist before exercises are built from them, and exercises
        ''' must exist before their structure is built.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate() 'Button Generate

            GenerateNewData()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()

        End Sub


        ''' <summary>
        ''' Refresh keeps the current fractions and only recomputes each exercise's solution.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate() 'Button Refresh

            CalculateSolutions()
            MyBase.ExerciseSetUpdate()

        End Sub


        ''' <summary>
        ''' After a file is read, ReadElement has already filled the fraction list, so exercises are
        ''' rebuilt from it and laid out before the base setup uses the width.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)

            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)

        End Sub


        ''' <summary>
        ''' The base refresh runs first, then layout is redone with the current appearance.
        ''' </summary>
        Public Overrides Sub Refresh()

            MyBase.Refresh()
            RefreshStructure()

        End Sub


        ''' <summary>
        ''' Produces NumberOfExercises fractions. Each attempt picks a format and a denominator,
        ''' draws a numerator below the denominator, optionally scales both, and then applies the
        ''' format. The result is kept unless it equals an earlier fraction.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim included As New ArrayList
            included = GetSelectedFractionFormats()

            Dim randomInclude As Integer
            Dim include As String = String.Empty

            Dim denominator As Integer
            Dim numerator As Integer
            Dim factor As Integer
            Dim newFraction As Fraction

            ' A 200-entry array of denominators drawn from the chosen list, read through a running
            ' counter.
            Dim denominatorRandom As Integer() = GetRandomIntegerArray(Denominators, 200)
            Dim lowRange As Integer = RangeLow
            Dim highRange As Integer = RangeHigh
            lowRange = CheckMinValue(lowRange, highRange)

            Fractions.Clear()
            ' Resetting DuplicateCount makes it count only the duplicates forced in this run.
            DuplicateCount = 0
            For j = 0 To NumberOfExercises - 1

                ' Up to 1001 attempts per exercise to find a fraction that is not already in the
                ' list.
                For i = 0 To 1000
                    randomInclude = GetRandomInteger(0, included.Count)
                    include = included(randomInclude).ToString
                    denominator = denominatorRandom(GetRandomCounter200())
                    ' Random.Next excludes its upper bound, so the numerator runs from 1 to
                    ' denominator minus 1; for denominator 4 it is 1, 2 or 3.
                    numerator = MyRandom.Next(1, denominator)

                    If EquivalentFractions Then
                        Dim lowval As Integer = lowRange
                        ' The factor is at least 2 so the fraction can be reduced; for example,
                        ' 3/4 with factor 3 becomes 9/12.
                        If lowval < 2 Then lowval = 2
                        factor = MyRandom.Next(lowval, highRange + 1)
                        numerator = numerator * factor
                        denominator = denominator * factor
                    End If

                    ' Continuing 9/12: improper with factor 2 gives 2·12+9 = 33, so 33/12.
                    ' No-remainder with factor 2 replaces the numerator, giving 24/12. Proper
                    ' leaves the fraction unchanged.
                    Select Case include
                        Case "proper"
                        Case "improper"
                            factor = MyRandom.Next(lowRange, highRange + 1)
                            numerator = denominator * factor + numerator
                        Case "improperNoRemainder"
                            factor = MyRandom.Next(lowRange, highRange + 1)
                            numerator = denominator * factor
                    End Select

                    ' The whole-number part is 0 because the whole part of an improper fraction is
                    ' folded into the numerator.
                    newFraction = New Fraction(numerator, denominator, 0)

                    'Is this a duplicate?
                    Dim duplicate As Boolean
                    ' Compares the candidate against the fractions already accepted in this run,
                    ' using Fraction's equality operator.
                    For k = 0 To j - 1
                        If newFraction = Fractions(k) Then
                            duplicate = True
                            Exit For
                        Else
                            duplicate = False
                        End If
                    Next

                    If Not duplicate Then
                        Fractions.Add(newFraction)
                        Exit For
                    ElseIf i = 1000 Then
                        Fractions.Add(newFraction)
                        DuplicateCount += 1
                    End If
                Next
            Next


            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If

        End Sub


        ''' <summary>
        ''' Decodes the format flags: 1 is proper, 2 is improper and 4 is no remainder, so 5 yields
        ''' proper and improperNoRemainder. A value that sets none of these, such as 0, falls back
        ''' to proper, as the grid comment promises.
        ''' </summary>
        Private Function GetSelectedFractionFormats() As ArrayList
            Dim formats As New ArrayList
            Select Case CInt(FractionFormatOptions)
                Case 1, 3, 5, 7
                    formats.Add("proper")
            End Select

            Select Case CInt(FractionFormatOptions)
                Case 2, 3, 6, 7
                    formats.Add("improper")
            End Select

            Select Case CInt(FractionFormatOptions)
                Case 4, 5, 6, 7
                    formats.Add("improperNoRemainder")
            End Select

            If formats.Count = 0 Then formats.Add("proper")
            Return formats
        End Function


        ''' <summary>
        ''' Rebuilds all exercises from the fraction list. It computes each solution and records the
        ''' list position that EditItem later uses to write an edit back.
        ''' </summary>
        Public Sub CreateExercises()
            Items.Clear()
            Dim count As Integer

            For count = 0 To Fractions.Count - 1
                Dim newExercise As SimplifyingFractionsExercise = New SimplifyingFractionsExercise(Fractions(count))
                newExercise.CalculateSolution()
                newExercise.ExerciseIndex = count
                Me.Items.Add(newExercise)
            Next
        End Sub


        Private Sub CreateStructure()
            For Each currentExercise As Exercise In Items
                currentExercise.CreateStructure()
            Next
        End Sub


        Private Sub CalculateSolutions()
            For Each currentExercise As Exercise In Items
                currentExercise.CalculateSolution()
            Next
        End Sub


        ''' <summary>
        ''' Formats each exercise with the main font and with a second font at 0.7 of its size, so
        ''' 12 pt gives 8.4 pt. It then sets shared answer lines and computes dimensions last, so
        ''' they reflect both steps. The small font is created and disposed here.
        ''' </summary>
        Private Sub RefreshStructure()
            Dim itemFont As Font = Appearance.MyFont
            Const sizeRatio As Double = 0.7
            Dim smallF As New Font(itemFont.FontFamily, CSng(itemFont.Size * sizeRatio), itemFont.Style)

            For Each currentExercise As SimplifyingFractionsExercise In Items
                currentExercise.RefreshStructureFormat(itemFont, smallF, Appearance.MyColor, Appearance.MyKeyColor)
                currentExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            SetAnswerLines()

            For Each currentExercise As SimplifyingFractionsExercise In Items
                currentExercise.CalculateDimensions()
            Next

            smallF.Dispose()

        End Sub


        ''' <summary>
        ''' Every answer line gets the width of the widest answer label so that the lines align; the
        ''' width starts at 0.
        ''' </summary>
        Private Sub SetAnswerLines()

            Dim width As Integer

            For Each currentExercise As Exercise In Items
                Dim expressionWidth As Integer = currentExercise.AcquireAnswerLabelWidth()
                If expressionWidth > width Then width = expressionWidth
            Next

            For Each currentExercise As Exercise In Items
                currentExercise.AnswerLineWidth = width
                currentExercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub


        ''' <summary>
        ''' Writes the set element with its general properties, then the base content, then an
        ''' Exercises element holding each exercise's own XML; ReadElement expects this layout.
        ''' </summary>
        Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            'Exercises
            writer.WriteStartElement("Exercises", "http://www.zallalor.com")
            For Each currentExercise As SimplifyingFractionsExercise In Items
                writer = currentExercise.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()
            Return writer

        End Function


        ''' <summary>
        ''' Writes settings only, without exercises; an InvalidOperationException is handled and the
        ''' writer is returned as is.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter

            Try
                If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

                writer = XmlUtilities.WriteProperties(writer, Me, "General")
                writer = MyBase.WriteOptions(writer)
                Return writer

            Catch ex As InvalidOperationException
                Exceptions.Handle(ex)
                Return writer

            End Try

        End Function


        ''' <summary>
        ''' Reads the settings and base content, then walks the Exercises element. Each exercise
        ''' element's child elements carry three attributes, and each child becomes a fraction
        ''' appended to the list. SetupAfterOpen later builds the exercises from that list.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim descendant As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            ' Moves onto the first Exercises element found among the descendants.
            descendant.MoveNext()
            descendant = descendant.Current.SelectChildren(XPathNodeType.Element)
            If descendant.Count > 0 Then
                Do While descendant.MoveNext
                    Dim number As XPathNodeIterator = descendant.Current.SelectChildren(XPathNodeType.Element)
                    Do While number.MoveNext
                        ' Attributes are read by position, so their order must be whole number,
                        ' numerator, then denominator.
                        number.Current.MoveToFirstAttribute()
                        Dim wholeNumber As Integer = IntegerStringToInvariantInteger(number.Current.Value)
                        number.Current.MoveToNextAttribute() : Dim numerator As Integer = IntegerStringToInvariantInteger(number.Current.Value)
                        number.Current.MoveToNextAttribute() : Dim denominator As Integer = IntegerStringToInvariantInteger(number.Current.Value)
                        Dim savedFraction As Fraction = New Fraction(numerator, denominator, wholeNumber)
                        Fractions.Add(savedFraction)
                        ' Returns from the attributes to the element so that the child iterator
                        ' can advance.
                        number.Current.MoveToParent()
                    Loop
                Loop
            End If

        End Sub


        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Return

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)

        End Sub


        ''' <summary>
        ''' Opens the exercise's own editor; only a confirmed edit of this set's exercise type
        ''' returns True.
        ''' </summary>
        Public Overrides Function EditItem(item As Item) As Boolean

            If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim editedExercise As SimplifyingFractionsExercise = TryCast(item, SimplifyingFractionsExercise)
                If editedExercise IsNot Nothing Then
                    Dim answer As Boolean = editedExercise.Edit()
                    If answer Then
                        ' The edit gives the exercise a new fraction; the set saves and rebuilds from its own list, so the list takes it too.
                        Fractions(editedExercise.ExerciseIndex) = editedExercise.Fraction
                        ' The answer bank entry at the same index is replaced with the new
                        ' solution text.
                        AnswerBank.ChangeAnswerBank(editedExercise.ExerciseIndex, editedExercise.Solution.ToString)
                        Return True
                    End If
                End If
            End If

            Return False
        End Function


        ''' <summary>
        ''' MemberwiseClone shares the fraction list, so the copy is given a new list of cloned
        ''' fractions before the base Clone overload finishes the copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim ss As SimplifyingFractions = DirectCast(MemberwiseClone(), SimplifyingFractions)

            Dim tempList As New TCollection(Of Fraction)
            For Each fractionItem As Fraction In Fractions
                tempList.Add(DirectCast(fractionItem.Clone, Fraction))
            Next
            ss.Fractions = tempList

            ss = DirectCast(Clone(ss), SimplifyingFractions)
            Return ss
        End Function

#End Region


    End Class
End Namespace
