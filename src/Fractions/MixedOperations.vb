' Builds a set of mixed-number exercises where two fractions with whole parts are added,
' subtracted, multiplied or divided. It also keeps, renders, shuffles and saves these exercises.
' GenerateNewData draws random operands into ValueSets. UpdateValueSets computes each solution.
' CreateExercises wraps each value set in an exercise at a matching index, and CreateStructure and
' RefreshStructure lay those exercises out. ValueSets is the shared state behind every other
' member: the Items list is rebuilt from it after generation, opening, shuffling and cloning, and
' it is written to and read from XML next to the grid properties.
Option Explicit On
Option Infer Off
Option Strict On

Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml.XPath

Namespace Fractions

    ''' <summary>
    ''' Exercise set for mixed-number arithmetic. Each exercise's operands and operation come from
    ''' one entry of ValueSets at the same index.
    ''' </summary>
    Public Class MixedOperations
        Inherits DocData.ExerciseSet

        ''' <summary>
        ''' Source data for the exercises. Items is rebuilt from this collection, so the order here
        ''' is the order on the sheet and in the answer bank.
        ''' </summary>
        Private _valueSets As New MyCollections.TCollection(Of MixedOperationsValueSet)
        ''' <summary>
        ''' Bit flags read by GetSelectedOperationsArray: 1 is addition, 2 subtraction, 4
        ''' multiplication and 8 division, so 6 means subtraction plus multiplication.
        ''' </summary>
        Private _operations As OperationEnumerations = OperationEnumerations.Addition
        ''' <summary>
        ''' Pipe-separated list of denominators, passed to Utilities.GetRandomIntegerArray as the
        ''' pool for every drawn denominator.
        ''' </summary>
        Private _denominators As String = "3|4|5|6|8"
        ''' <summary>
        ''' When True, both fractions of an exercise share the first drawn denominator, and
        ''' subtraction picks numerators so that the first fraction stays larger.
        ''' </summary>
        Private _commonDenominators As Boolean = True
        ''' <summary>
        ''' Upper bound for the whole-number parts of both operands. The default range 1 to 9 gives
        ''' whole parts in that span.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        ''' <summary>
        ''' Lower bound for the whole-number parts. It is passed through Utilities.CheckMinValue
        ''' against RangeHigh before use.
        ''' </summary>
        Private _rangeLow As Integer = 1

        Public ReadOnly Property ValueSets As MyCollections.TCollection(Of MixedOperationsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' The four display names map, in order, to the flag bits 1, 2, 4 and 8 that
        ''' GetSelectedOperationsArray tests.
        ''' </summary>
        <Browsable(True),
         VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")>
        Public Property Operations As OperationEnumerations
            Get
                Return _operations
            End Get
            Set(value As OperationEnumerations)
                _operations = value
            End Set
        End Property

        ''' <summary>
        ''' Edited as text through a dedicated denominators editor; the stored value is the raw
        ''' pipe-separated string.
        ''' </summary>
        <Browsable(True),
         TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
         [Editor](GetType(Properties.Editors.EditorDenominators), GetType(UITypeEditor))>
        Public Property Denominators As String
            Get
                Return _denominators
            End Get
            Set(value As String)
                _denominators = value
            End Set
        End Property

        <Browsable(True),
         VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
        Public Property CommonDenominators As Boolean
            Get
                Return _commonDenominators
            End Get
            Set(value As Boolean)
                _commonDenominators = value
            End Set
        End Property

        ''' <summary>
        ''' The grid validator limits entry to 0 through 99, matching the comment text set in
        ''' GetProperties.
        ''' </summary>
        <Browsable(True),
         VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 99)>
        Public Property RangeHigh As Integer
            Get
                Return _rangeHigh
            End Get
            Set(value As Integer)
                _rangeHigh = value
            End Set
        End Property

        <Browsable(True),
         VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 99)>
        Public Property RangeLow As Integer
            Get
                Return _rangeLow
            End Get
            Set(value As Integer)
                _rangeLow = value
            End Set
        End Property

        ''' <summary>
        ''' Fills the property grid. GetInitialProperties must run first because it returns the
        ''' General category that every property here is appended to, and GetFinalProperties runs
        ''' last to add the trailing entries.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim CatGeneral As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim Prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim PropCardinal As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            CatGeneral = GetInitialProperties(propGrid)
            Prop = propGrid.AppendProperty(CatGeneral, 2, "Operations", Me,
                                           "Operations", "")
            Prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            Prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            ' Row height is multiplied by the number of displayed values (four operation names),
            ' so each checkbox gets its own row.
            Prop.Property.HeightMultiplier = Prop.Property.Value.GetDisplayedValues.Length
            Prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            Prop.Property.Comment = "Selects the operations for the activity. NOTE: If no " &
                "operation is selected, the activity will default " &
                "to addition."

            Prop = propGrid.AppendProperty(CatGeneral, 1, "Denominators", Me,
                                           "Denominators", "")
            Prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            Prop.Property.Comment = "Sets the possible denominator values."

            Prop = propGrid.AppendProperty(CatGeneral, 2, "Common Denominators", Me,
                                           "CommonDenominators", "")
            Prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            Prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            Prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            Prop.Property.Comment = "Specifies whether denominators are common in each " &
                "exercise."

            ' The two range properties are grouped under their own subcategory inside General
            ' rather than listed beside the operation settings.
            PropCardinal = propGrid.AppendSubCategory(CatGeneral, 1,
                                                      "Cardinal Numbers")

            Prop = propGrid.AppendProperty(PropCardinal, 1, "Range High", Me,
                                           "RangeHigh", "")
            Prop.Property.Comment = "Sets the high end of the value range. Valid values: 0 to 99."
            Prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            Prop = propGrid.AppendProperty(PropCardinal, 1, "Range Low", Me,
                                           "RangeLow", "")
            Prop.Property.Comment = "Sets the low end of the value range. Valid values: 0 to 99."
            Prop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' Sets the saved element name, the display name, the default instructions, and turns on
        ''' the answer bank used later by EditItem.
        ''' </summary>
        Public Sub New()
            ElementName = "Fractions.MixedOperations"
            Name = "Mixed Operations with Fractions"
            Instructions.Text = "Calculate."
            HasAnswerBank = True
        End Sub

        ''' <summary>
        ''' Full regeneration, in a required order: draw new value sets, compute their solutions,
        ''' wrap them in exercises, then build each exercise's structure before the base class
        ''' finishes.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            UpdateValueSets()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Recomputes the solutions of the existing value sets without drawing new operands.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            UpdateValueSets()
            MyBase.ExerciseSetUpdate()

        End Sub

        ''' <summary>
        ''' After loading from a file, the value sets already exist, so only the exercises and their
        ''' layout are rebuilt, and fonts and answer lines are applied before the base setup.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Integer)
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Fills ValueSets with NumberOfExercises entries. Each entry gets up to 1001 attempts to
        ''' find a combination of operands and operation not already present. If all attempts
        ''' collide, the last one is kept and counted in DuplicateCount.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim vsFound As Boolean
            Dim valueSet As MixedOperationsValueSet

            Dim denominator1 As Integer
            Dim denominator2 As Integer
            Dim numerator1 As Integer
            Dim numerator2 As Integer
            Dim whole1 As Integer
            Dim whole2 As Integer
            Dim fraction1 As Fraction = Nothing
            Dim fraction2 As Fraction = Nothing


            Dim arrOperations As New ArrayList
            arrOperations = GetSelectedOperationsArray()
            ' GetSelectedOperationsArray falls back to addition when no flag is set, so this list
            ' reaches this point with at least one entry.
            If arrOperations.Count = 0 Then Exit Sub


            Dim intOperation As Integer
            Dim strOperation As String = String.Empty

            ' Pool of 200 denominators drawn from the Denominators list. Single denominators are
            ' picked from it through Utilities.GetRandomCounter200.
            Dim intRandoms() As Integer = Utilities.GetRandomIntegerArray(Denominators, 200)

            Dim lowVal As Integer = RangeLow
            Dim highVal As Integer = RangeHigh

            ' The low bound is checked against the high bound before any whole part is drawn.
            lowVal = Utilities.CheckMinValue(lowVal, highVal)

            ValueSets.Clear()

            DuplicateCount = 0

            For i As Integer = 0 To NumberOfExercises - 1
                For x As Integer = 0 To 1000
                    ' Picks one selected operation at random for each attempt, so an exercise set
                    ' can mix operations.
                    intOperation = Utilities.GetRandomInteger(0, arrOperations.Count)
                    strOperation = arrOperations(intOperation).ToString

                    Select Case strOperation
                        Case "addition", "multiplication", "division"

                            ' Whole parts come from lowVal through highVal; highVal + 1 is passed
                            ' as the upper argument of Next.
                            whole1 = MyRandom.Next(lowVal, highVal + 1)
                            whole2 = MyRandom.Next(lowVal, highVal + 1)

                            denominator1 = intRandoms(Utilities.GetRandomCounter200)

                            If CommonDenominators = False Then
                                denominator2 = intRandoms(Utilities.GetRandomCounter200)
                            Else
                                denominator2 = denominator1
                            End If

                            ' Numerators start at 1, so each fractional part is nonzero, and they
                            ' are drawn below the denominator.
                            numerator1 = MyRandom.Next(1, denominator1)
                            numerator2 = MyRandom.Next(1, denominator2)

                            fraction1 = New Fraction(numerator1, denominator1, whole1)
                            fraction2 = New Fraction(numerator2, denominator2, whole2)

                        ' Subtraction must give a nonnegative result, so the first operand is
                        ' built to be the larger one.
                        Case "subtraction"
                            ' whole2 is drawn first with highVal as the upper argument, so whole1
                            ' can then be drawn from whole2 upward.
                            whole2 = MyRandom.Next(lowVal, highVal)

                            ' Two tries to make whole1 differ from whole2. If both tries match,
                            ' the equal-wholes branch below orders the numerators instead.
                            For j As Integer = 0 To 1
                                whole1 = MyRandom.Next(whole2, highVal + 1)
                                If whole1 <> whole2 Then Exit For
                            Next

                            ' Up to 201 tries to get fraction2 < fraction1. The loop ends early as
                            ' soon as that holds.
                            For n As Integer = 0 To 200
                                denominator1 = intRandoms(Utilities.GetRandomCounter200)

                                If CommonDenominators = False Then
                                    denominator2 = intRandoms(Utilities.GetRandomCounter200)
                                Else
                                    denominator2 = denominator1
                                End If

                                ' With equal whole parts and a common denominator, the order
                                ' depends on the numerators alone, so numerator2 is drawn first
                                ' and numerator1 above it. With denominator 3, numerator2 is 1 and
                                ' numerator1 is 2, giving for example 4 2/3 − 4 1/3.
                                If whole1 = whole2 Then
                                    If CommonDenominators = True Then
                                        ' With denominator 2 the only proper numerator is 1, so
                                        ' both are set to 1. With equal wholes the two fractions
                                        ' are then equal, the comparison below fails, and another
                                        ' denominator is tried.
                                        If denominator2 = 2 Then
                                            numerator1 = 1
                                            numerator2 = 1
                                        Else
                                            numerator2 = MyRandom.Next(1, denominator2 - 1)
                                            numerator1 = MyRandom.Next(numerator2 + 1, denominator1)
                                        End If
                                    Else
                                        numerator1 = MyRandom.Next(1, denominator1)
                                        numerator2 = MyRandom.Next(1, denominator2)
                                    End If
                                Else
                                    ' When whole1 is larger, the first fraction is already larger
                                    ' whatever the proper fractional parts are, so the numerators
                                    ' can be in either order.
                                    If CommonDenominators = True Then
                                        If denominator2 = 2 Then
                                            numerator1 = 1
                                            numerator2 = 1
                                        Else
                                            numerator1 = MyRandom.Next(1, denominator2 - 1)
                                            numerator2 = MyRandom.Next(numerator1 + 1, denominator1)
                                        End If
                                    Else
                                        numerator1 = MyRandom.Next(1, denominator1)
                                        numerator2 = MyRandom.Next(1, denominator2)
                                    End If
                                End If

                                fraction1 = New Fraction(numerator1, denominator1, whole1)
                                fraction2 = New Fraction(numerator2, denominator2, whole2)

                                If fraction2 < fraction1 Then Exit For
                            Next
                    End Select

                    'Check for duplicates
                    For y As Integer = 0 To i - 1

                        If fraction1 = ValueSets(y).Fraction1 And
                            fraction2 = ValueSets(y).Fraction2 And
                            strOperation = ValueSets(y).Operation Then
                            vsFound = True
                            Exit For
                        Else
                            vsFound = False
                        End If
                    Next

                    ' A new combination is stored and the attempt loop is left, which moves on to
                    ' the next exercise.
                    If vsFound = False Then
                        valueSet = New MixedOperationsValueSet
                        valueSet.Fraction1 = fraction1
                        valueSet.Fraction2 = fraction2
                        valueSet.Operation = strOperation
                        ValueSets.Add(valueSet)
                        Exit For
                    Else
                        'eliminate infinite loop
                        If x = 1000 Then
                            valueSet = New MixedOperationsValueSet
                            valueSet.Fraction1 = fraction1
                            valueSet.Fraction2 = fraction2
                            valueSet.Operation = strOperation
                            ValueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                    End If
                Next
            Next

            ' Flags the set so the duplicate count can be shown.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Turns the Operations flags into a list of operation names, in the order addition,
        ''' subtraction, multiplication, division. Each Select lists the values 0 to 15 that have
        ''' that operation's bit set. For example, 13 (8+4+1) yields addition, multiplication and
        ''' division.
        ''' </summary>
        Private Function GetSelectedOperationsArray() As ArrayList

            Dim arrOperations As New ArrayList

            Select Case CInt(Operations)
                Case 1, 3, 5, 7, 9, 11, 13, 15
                    arrOperations.Add("addition")
            End Select

            Select Case CInt(Operations)
                Case 2, 3, 6, 7, 10, 11, 14, 15
                    arrOperations.Add("subtraction")
            End Select

            Select Case CInt(Operations)
                Case 4, 5, 6, 7, 12, 13, 14, 15
                    arrOperations.Add("multiplication")
            End Select

            Select Case CInt(Operations)
                Case 8, 9, 10, 11, 12, 13, 14, 15
                    arrOperations.Add("division")
            End Select

            ' Values with no listed match, including 0, fall back to addition, as the grid comment
            ' states.
            If arrOperations.Count = 0 Then arrOperations.Add("addition")

            Return arrOperations
        End Function

        Private Sub UpdateValueSets()
            For Each valueSet As MixedOperationsValueSet In ValueSets
                valueSet.CalculateSolution()
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds Items from ValueSets. ExerciseIndex matches the position, and EditItem relies
        ''' on it to update the matching answer bank entry.
        ''' </summary>
        Public Sub CreateExercises()

            Items.Clear()

            For i As Integer = 0 To ValueSets.Count - 1
                Dim exercise As New MixedOperationsExercise(ValueSets(i))
                exercise.ExerciseIndex = i
                Items.Add(exercise)
            Next

        End Sub

        Private Sub CreateStructure()

            For Each exercise As Exercise In Items
                exercise.CreateStructure()
            Next

        End Sub

        ''' <summary>
        ''' Applies fonts, colors, numbering and answer lines to all exercises. The order matters:
        ''' each exercise is formatted first, then answer line widths are set from the formatted
        ''' labels, then dimensions are calculated from those widths.
        ''' </summary>
        Private Sub RefreshStructure()

            'Defines small text for displaying fraction constituents
            Dim initFont As Font = Appearance.MyFont
            ' Fraction parts are drawn at 70% of the main font size; for example, a 12-point font
            ' gives 8.4-point numerators and denominators.
            Dim initFontSize As Single = CSng(initFont.Size * 0.7)
            Dim initFontSmall As New Font(initFont.FontFamily, initFontSize, initFont.Style)

            For Each exercise As MixedOperationsExercise In Items
                'Set structure, solution and saved bitmap formats
                exercise.RefreshStructureFormat(initFont, initFontSmall,
                                                Appearance.MyColor, Appearance.MyKeyColor)

                'Format and set exercise number
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            'Set answer line widths
            SetAnswerLines()

            ' Runs only after SetAnswerLines so that each row height takes the shared answer line
            ' width into account.
            For Each exercise As MixedOperationsExercise In Items
                'Set row height to the longest answer label
                exercise.CalculateDimensions()
            Next

            ' The small font is created on every refresh and disposed here once all exercises have
            ' been laid out.
            initFontSmall.Dispose()
        End Sub

        ''' <summary>
        ''' Makes every answer line as wide as the widest answer label, so the lines align. For
        ''' label widths 40, 65 and 52, all three lines get width 65; with no items the width stays
        ''' 0.
        ''' </summary>
        Private Sub SetAnswerLines()

            Dim exercise As Exercise
            Dim longestLabel As Integer

            'longest label
            For Each exercise In Items
                Dim intCurrentLabel As Integer = exercise.AcquireAnswerLabelWidth

                If intCurrentLabel > longestLabel Then longestLabel = intCurrentLabel
            Next

            For Each exercise In Items
                exercise.AnswerLineWidth = longestLabel
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next

        End Sub

        ''' <summary>
        ''' Reorders the exercises randomly. The value sets are cloned in scrambled order, then
        ''' ValueSets is refilled and the exercises are rebuilt, which also renumbers ExerciseIndex
        ''' to match the new positions.
        ''' </summary>
        Public Overrides Sub Shuffle()

            Dim newValueSets As New MyCollections.TCollection(Of MixedOperationsValueSet)
            Dim newItems As New Items.ItemCollection
            ' Holds one scrambled index per value set. Position i of the new order takes the value
            ' set at scrambledNumbers(i).
            Dim scrambledNumbers As MyCollections.TCollection(Of Integer) = _
                Utilities.GetScrambledIntegers(ValueSets.Count)

            'Construct new value set collection in scambled order
            For i As Integer = 0 To ValueSets.Count - 1
                Dim valueSet As MixedOperationsValueSet = ValueSets(scrambledNumbers(i))
                newValueSets.Add(DirectCast(valueSet.Clone, MixedOperationsValueSet))

                newItems.Add(DirectCast(Items(scrambledNumbers(i)).Clone, Items.Exercise))
            Next

            'Clear the old value set collection and exercise items
            ValueSets.Clear()
            Items.Clear()

            'Fill the value set collection in new order
            For Each valueSet As MixedOperationsValueSet In newValueSets
                ValueSets.Add(DirectCast(valueSet.Clone, MixedOperationsValueSet))
            Next

            CreateExercises()
            CreateStructure()

        End Sub

        ''' <summary>
        ''' Writes one element holding the general properties and the base-class content. A nested
        ''' ValueSets element holds each value set in the current order, so a reload restores the
        ''' same exercises.
        ''' </summary>
        Public Overrides Function WriteElement(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As MixedOperationsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Saves only the settings, without any generated value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ''' <summary>
        ''' Restores the properties and base content, then adds one value set for each child element
        ''' of the first ValueSets descendant. Each value set reads its own child elements,
        ''' mirroring WriteElement.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim valueIter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets",
                                                                                    "http://www.zallalor.com",
                                                                                    True)
            valueIter.MoveNext()
            valueIter = valueIter.Current.SelectChildren(XPathNodeType.Element)

            ' A ValueSets element with no children adds nothing; exercises are built from these
            ' value sets later in SetupAfterOpen.
            If valueIter.Count > 0 Then
                While valueIter.MoveNext
                    Dim valueSet As New MixedOperationsValueSet
                    Dim valueItem As XPathNodeIterator = valueIter.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueItem)
                    ValueSets.Add(valueSet)
                End While
            End If

        End Sub

        ''' <summary>
        ''' Reads only the settings, the counterpart of WriteOptions.
        ''' </summary>
        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
            If iterator Is Nothing Then Exit Sub
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Returns True only when the item is a mixed-operations exercise and its edit succeeds. In
        ''' that case the answer bank entry at the exercise's index is replaced with its new
        ''' formatted solution.
        ''' </summary>
        Public Overrides Function EditItem(item As Items.Item) As Boolean
            If item Is Nothing Then Return False

            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim itemExs As MixedOperationsExercise = TryCast(item, MixedOperationsExercise)

                If itemExs IsNot Nothing Then
                    If itemExs.Edit Then
                        AnswerBank.ChangeAnswerBank(itemExs.ExerciseIndex, itemExs.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' MemberwiseClone would leave the copy sharing this object's value set collection, so a
        ''' cloned collection is put in its place. The copy is then passed through the Clone
        ''' overload before it is returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim temp As MixedOperations = DirectCast(MemberwiseClone(), MixedOperations)
            temp._valueSets = DirectCast(ValueSets.Clone, MyCollections.TCollection(Of MixedOperationsValueSet))

            'clone
            temp = DirectCast(Me.Clone(temp), MixedOperations)

            Return temp
        End Function
    End Class
End Namespace
