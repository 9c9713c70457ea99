' Builds and maintains an exercise set of division problems that pair a whole number with a proper
' fraction, in either order or mixed. GenerateNewData fills ValueSets with non-repeating pairs
' drawn from the Task, Denominators and range settings. UpdateValueSets then computes each
' solution, and CreateExercises wraps each value set in an exercise at the same index.
' CreateStructure and RefreshStructure build and lay out those exercises. ValueSets is the
' persisted state: the XML methods save and restore it, and SetupAfterOpen rebuilds the exercises
' from it. Shuffle and EditItem depend on Items(i) and ValueSets(i) describing the same problem.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Namespace Fractions
Public Class DivisionWholeNumbers
Inherits DocData.ExerciseSet
#Region "Properties"
    ''' <summary>
    ''' One value set per exercise. Items is rebuilt from this collection in the same order, so
    ''' index i in both refers to the same problem.
    ''' </summary>
    Private _valueSets As New TCollection(Of DivisionWholeNumbersValueSet)
    Public ReadOnly Property ValueSets As TCollection(Of DivisionWholeNumbersValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Decides which operand is the whole number. WholeNumbersByFractions stores it as Fraction1
    ''' and FractionsByWholeNumbers stores it as Fraction2. Mixed chooses the order separately for
    ''' each exercise in GenerateNewData.
    ''' </summary>
    Private _task As TaskEnumeration = TaskEnumeration.WholeNumbersByFractions
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs({"Whole Numbers by Fractions", "Fractions by Whole Numbers", "Mixed"})>
    Public Property Task As TaskEnumeration
        Get
            Return _task
        End Get
        Set(value As TaskEnumeration)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' Pipe-separated list of allowed denominators, which GenerateNewData hands to
    ''' GetRandomIntegerArray to get the array it draws from.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    <ComponentModel.Browsable(True)>
    <ComponentModel.TypeConverter(GetType(ConverterGeneric)),
            ComponentModel.Editor(GetType(Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor))>
    Public Property Denominators As String
        Get
            Return _denominators
        End Get
        Set(value As String)
            _denominators = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound for the whole-number operand. The grid validator limits it to 1 through 99999,
    ''' but nothing here compares it with RangeLow.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99999)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound for the whole-number operand. GenerateNewData passes it through
    ''' Utilities.CheckMinValue together with RangeHigh before any value is drawn.
    ''' </summary>
    Private _rangeLow As Integer = 1
    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValidator(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 1, 99999)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property
#End Region

#Region "Property Grid"
    ''' <summary>
    ''' GetInitialProperties runs first and GetFinalProperties last, so the entries added here sit
    ''' between the base-class entries. Every entry added here carries the ExerciseSetGenerate tag.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim propEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum2 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        Dim propEnum3 As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        propEnum = GetInitialProperties(propGrid)

        '-------- Fraction Properties --------
        propEnum2 = propGrid.AppendProperty(propEnum, 3, "Task", Me, "Task", "")
        propEnum2.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum2.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
        ' Gives the radio-button property one row per displayed label, so the three task choices
        ' each get their own line.
        propEnum2.Property.HeightMultiplier = propEnum2.Property.Value.GetDisplayedValues.Length
        propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum2.Property.Comment = "Sets the task for this activity."

        propEnum2 = propGrid.AppendProperty(propEnum, 1, "Denominators", Me, "Denominators", "")
        propEnum2.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum2.Property.Comment = "Sets the possible denominator values."

        '-------- Cardinal Numbers --------
        propEnum2 = propGrid.AppendSubCategory(propEnum, 1, "Cardinal Numbers")
        ' Formats the validator limits with the current culture's group separator, for example "1
        ' to 99,999" under en-US. The same text is reused by both range comments.
        Dim strRange = 1.ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & 99999.ToString("N0", Globalization.CultureInfo.CurrentCulture)

        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Range High", Me, "RangeHigh", "")
        propEnum3.Property.Comment = "Sets the high end of the value range. Valid values: " & strRange
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum3 = propGrid.AppendProperty(propEnum2, 1, "Range Low", Me, "RangeLow", "")
        propEnum3.Property.Comment = "Sets the low end of the value range. Valid values: " & strRange
        propEnum3.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub
#End Region


#Region "Constructors"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="DivisionWholeNumbers"/> class.
    ''' </summary>
    Public Sub New()
        ElementName = "Fractions.DivisionWholeNumbers"
        Name = "Division with Whole Numbers"

        Instructions.Text = "Divide."

        HasAnswerBank = True
    End Sub
#End Region

#Region "Data Generation"
    ''' <summary>
    ''' After new data, updates the valuesets, creates the exercises, and creates the structure.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' Order matters: solutions need the new value sets, exercises wrap those solved value
        ' sets, and the structure is built from the exercises.
        GenerateNewData()
        UpdateValueSets()
        CreateExercises()

        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        ' Recomputes solutions for the existing value sets only. The exercises and their structure
        ' are left as they are.
        UpdateValueSets()

        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' After a file is opened, ValueSets has already been filled by ReadElement. Here the exercises
    ''' are recreated, then built and formatted before the base setup runs.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        ' The fonts, answer lines and sizes are reapplied after the base refresh, so they reflect
        ' the current Appearance settings.
        RefreshStructure()
    End Sub
    ''' <summary>
    ''' Makes NumberOfExercises value sets. For each one it keeps drawing until the pair differs
    ''' from every earlier set, or until 1000 retries have failed.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        'declare variables
        Dim vs As DivisionWholeNumbersValueSet
        Dim whl1 As Integer
        Dim num1 As Integer
        Dim den1 As Integer
        Dim whl2 As Integer
        Dim num2 As Integer
        Dim den2 As Integer
        Dim fraction1 As Fraction
        Dim fraction2 As Fraction

        Dim taskType As Integer

        'set parameters
        Dim denominatorValues() As Integer = GetRandomIntegerArray(Denominators, 200)
        Dim low As Integer = RangeLow
        Dim high As Integer = RangeHigh

        'validate
        low = Utilities.CheckMinValue(low, high)

        'initialize objects
        ValueSets.Clear()
        DuplicateCount = 0
        Dim duplicatePresent As Boolean

        'loop through all exercises
        For j As Integer = 0 To NumberOfExercises - 1
            ' Counts attempts for the current exercise. It is reset for every j so that each
            ' exercise gets its own 1000-retry allowance.
            Dim duplicateCounter As Integer = 0

            'loop until unique is generated
            Do
                'determine exercise type
                Select Case Task
                    Case TaskEnumeration.WholeNumbersByFractions
                        taskType = 0
                    Case TaskEnumeration.FractionsByWholeNumbers
                        taskType = 1
                    Case TaskEnumeration.Mixed
                        ' Under Mixed the order is redrawn on every attempt, so a retry can switch
                        ' between whole-by-fraction and fraction-by-whole.
                        taskType = MyRandom.Next(2)
                End Select

                'generate cardinal.
                den1 = 0
                num1 = 0
                whl1 = MyRandom.Next(low, high + 1)

                fraction1 = New Fraction(num1, den1, whl1)

                'generate random proper fraction
                den2 = denominatorValues(GetRandomCounter200)
                num2 = MyRandom.Next(1, den2)
                whl2 = 0
                fraction2 = New Fraction(num2, den2, whl2)

                ' Checks only the j sets already added. For j = 0 the loop does not run, so
                ' duplicatePresent keeps its initial False.
                For k As Integer = 0 To j - 1
                    ' Compares in stored order: type 0 is stored as (whole, fraction) and the
                    ' other types as (fraction, whole). So 3 ÷ 1/4 and 1/4 ÷ 3 are not treated as
                    ' duplicates of each other.
                    If (taskType = 0 AndAlso fraction1 = ValueSets(k).Fraction1 AndAlso fraction2 = ValueSets(k).Fraction2) OrElse
                            (taskType <> 0 AndAlso fraction2 = ValueSets(k).Fraction1 AndAlso fraction1 = ValueSets(k).Fraction2) Then
                        duplicatePresent = True
                        Exit For
                    Else
                        duplicatePresent = False
                    End If
                Next

                If Not duplicatePresent Then
                    ' A unique pair is stored with its operands ordered by taskType, and Exit Do
                    ' moves on to the next exercise.
                    vs = New DivisionWholeNumbersValueSet
                    If taskType = 0 Then
                        vs.Fraction1 = fraction1
                        vs.Fraction2 = fraction2
                    Else
                        vs.Fraction1 = fraction2
                        vs.Fraction2 = fraction1
                    End If
                    vs.Task = taskType
                    ValueSets.Add(vs)
                    Exit Do
                Else
                    ' When the counter reaches 1000, the duplicate is stored anyway and counted.
                    ' The increment that follows takes the counter to 1001, which ends the Do
                    ' loop.
                    If duplicateCounter = 1000 Then
                        vs = New DivisionWholeNumbersValueSet
                        If taskType = 0 Then
                            vs.Fraction1 = fraction1
                            vs.Fraction2 = fraction2
                        Else
                            vs.Fraction1 = fraction2
                            vs.Fraction2 = fraction1
                        End If
                        vs.Task = taskType
                        ValueSets.Add(vs)

                        DuplicateCount += 1
                    End If
                End If
                duplicateCounter += 1
            Loop Until duplicateCounter > 1000
        Next

        ' ShowDuplicates is switched on only when at least one exercise had to accept a duplicate.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Must run before exercises are created or an answer is formatted, because the solutions live
    ''' on the value sets.
    ''' </summary>
    Private Sub UpdateValueSets()
        'set the results of each value set
        For Each vs As DivisionWholeNumbersValueSet In ValueSets
            vs.CalculateSolution()
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds Items from ValueSets. ExerciseIndex records each exercise's position, which
    ''' EditItem uses to address the matching answer-bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim ex As New DivisionWholeNumbersExercise(ValueSets(i))
            ex.ExerciseIndex = i
            Items.Add(ex)
        Next
    End Sub
    Private Sub CreateStructure()
        For Each ex As Exercise In Items
            ex.CreateStructure()
        Next
    End Sub
    Private Sub RefreshStructure()
        Dim segFont As Font = Appearance.MyFont
        ' The secondary font is 70% of the appearance font's size, so 12 pt gives 8.4 pt. It is
        ' disposed at the end because it is created here, while segFont is left alone.
        Dim smallFont As New Font(segFont.FontFamily, CSng(segFont.Size * 0.7), segFont.Style)
        For Each ex As DivisionWholeNumbersExercise In Items
            ex.RefreshStructureFormat(segFont, smallFont, Appearance.MyColor, Appearance.MyKeyColor)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        ' Answer-line widths are read after formatting so the label widths are current. Dimensions
        ' are calculated afterwards so they include those widths.
        SetAnswerLines()
        For Each ex As DivisionWholeNumbersExercise In Items
            ex.CalculateDimensions()
        Next

        smallFont.Dispose()
    End Sub

    ''' <summary>
    ''' Finds the widest answer label across all exercises and gives every exercise that width, so
    ''' the answer lines come out equal in length.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim initialValue As Integer
        For Each ex As Exercise In Items
            Dim tempValue As Integer = ex.AcquireAnswerLabelWidth
            If tempValue > initialValue Then initialValue = tempValue
        Next
        For Each ex As Exercise In Items
            ex.AnswerLineWidth = initialValue
            ex.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' GetScrambledIntegers supplies the permuted indices, and ValueSets is refilled in that order.
    ''' The exercises are then recreated from ValueSets so the two collections stay index-aligned.
    ''' The structure is built, but RefreshStructure is not called here.
    ''' </summary>
    Public Overrides Sub Shuffle()
        'set up temporary collections
        Dim tempValueSetCollection As New TCollection(Of DivisionWholeNumbersValueSet)
        Dim tempItemCollection As New ItemCollection

        'get new, scrambled number set
        Dim z As TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            tempValueSetCollection.Add(ValueSets(z(i)).Clone)
            tempItemCollection.Add(Items(z(i)).Clone)
        Next

        'clear the collection
        ValueSets.Clear()
        Items.Clear()

        'fill the collection with the clones
        For Each vs As DivisionWholeNumbersValueSet In tempValueSetCollection
            ValueSets.Add(vs.Clone)
        Next
        CreateExercises()
        CreateStructure()
    End Sub
#End Region

#Region "File Input/Output"
    ''' <summary>
    ''' Writes this set's element in this order: the General properties, then the base content, then
    ''' a ValueSets wrapper holding one entry per value set. ReadElement reads back the same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer.WriteStartElement(ElementName, "http://www.publisher.example")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        'write the data tool section
        writer.WriteStartElement("ValueSets", "http://www.publisher.example")
        For Each vs As DivisionWholeNumbersValueSet In ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function
    ''' <summary>
    ''' Saves only the settings, without value sets, so ReadOptions can apply them to another set.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Returns silently when there is no iterator. Value sets read from the file are appended to
    ''' ValueSets without clearing it first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)

        'Acquire the ValueSets
        Dim valueSetsIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.publisher.example", True)
        valueSetsIterator.MoveNext()
        valueSetsIterator = valueSetsIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If valueSetsIterator.Count > 0 Then
            While valueSetsIterator.MoveNext()
                Dim tempValueSet As New DivisionWholeNumbersValueSet
                Dim iterValueSet As Xml.XPath.XPathNodeIterator = valueSetsIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                tempValueSet.ReadXml(iterValueSet)
                ValueSets.Add(tempValueSet)
            End While
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub
#End Region

#Region "Edit"
    ''' <summary>
    ''' Returns True only when the item is one of this set's exercises and its editor reports a
    ''' change. In that case the answer-bank entry at the exercise's index is replaced with the new
    ''' formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim ex As DivisionWholeNumbersExercise = TryCast(item, DivisionWholeNumbersExercise)
                If ex IsNot Nothing Then
                    If ex.Edit() Then
                        AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
#End Region

    Public Overrides Function Clone() As Object

        ' MemberwiseClone copies the field references, so _valueSets is replaced with the result
        ' of ValueSets.Clone, giving the copy its own collection. The result is then passed
        ' through the Clone overload that takes the instance.
        Dim temp As DivisionWholeNumbers = CType(MemberwiseClone(), DivisionWholeNumbers)

        temp._valueSets = ValueSets.Clone()

        temp = Clone(temp)

        Return temp
    End Function

End Class
End Namespace
