Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Fractions
''' <summary>
''' Worksheet of conversions between mixed numbers and improper fractions. ValueSets(i) backs
''' Items(i).
''' </summary>
Public Class MixedToImproper
    Inherits DocData.ValueSetExerciseSet(Of MixedToImproperValueSet, MixedToImproperExercise)

#Region " Properties "

    ''' <summary>
    ''' True gives mixed numbers to write as improper fractions; False the other way round.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property MixedToImproper As Boolean = True

    ''' <summary>
    ''' This value is handed to each exercise in CreateExercise, so a change takes effect only when
    ''' exercises are created again.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property AnswersInLowestTerms As Boolean

    ''' <summary>
    ''' This is a "|"-separated list of denominators, passed as text to GetRandomIntegerArray.
    ''' </summary>
    <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDenominators), GetType(UITypeEditor))>
    Public Property Denominators As String = "2|3|4|5|6|8"

    ''' <summary>
    ''' RangeHigh is inclusive: GenerateNewData draws whole parts with MyRandom.Next(low, RangeHigh
    ''' + 1).
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RangeHigh As Integer = 9

    ''' <summary>
    ''' RangeLow is not used directly; it first goes through CheckMinValue together with RangeHigh.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RangeLow As Integer = 1

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim current As PropertyEnumerator

        ' The property is bound by name, so "MixedToImproper" must match the property's name
        ' exactly.
        current = propGrid.AppendProperty(parent, 2, "Mixed to Improper", Me, "MixedToImproper", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        current.Property.Value.Look = New PropertyCheckboxLook()
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Determines whether mixed numbers are written as improper fractions, or improper fractions as mixed numbers."

        current = propGrid.AppendProperty(parent, 2, "Answers in Lowest Terms", Me, "AnswersInLowestTerms", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        current.Property.Value.Look = New PropertyCheckboxLook()
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Determines whether answers are shown in lowest terms."

        current = propGrid.AppendProperty(parent, 1, "Denominators", Me, "Denominators", "")
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets the possible denominator values."

        ' RangeHigh and RangeLow are shown together as one high/low pair under "Cardinal Numbers".
        AppendHighLow(propGrid, parent, "Cardinal Numbers", "RangeHigh", "RangeLow", "value range", "1 to 99")

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "Fractions.MixedToImproper"
        Name = "Mixed Numbers and Improper Fractions"
        ' This instruction text matches only the default direction, MixedToImproper = True.
        Instructions.Text = "Write each mixed number as an improper fraction."
        HasAnswerBank = True
        KeepsOrder = True
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Each mixed number takes a denominator from Denominators, a numerator below it and a whole
    ''' part from the cardinal range.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Two hundred random entries are drawn from Denominators, and GetRandomCounter200 picks an
        ' index into them for each try.
        Dim denominatorRandom As Integer() = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)
        Dim low As Integer = MyMath.Utilities.CheckMinValue(RangeLow, RangeHigh)

        ' The list is cleared first so that IsDuplicate compares only against value sets made in
        ' this run.
        ValueSets.Clear()
        DuplicateCount = 0
        For j As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As New MixedToImproperValueSet
            valueSet.MixedToImproper = MixedToImproper
            ' A set gets up to 1001 tries. If the last try is still a duplicate, it is kept anyway
            ' and counted in DuplicateCount.
            For i As Integer = 0 To 1000
                ' A floor of 2 keeps MyRandom.Next(1, denominator) non-empty, so the numerator
                ' runs from 1 to denominator - 1. For example, denominator 4 with whole part 2
                ' gives 2 1/4, 2 2/4 or 2 3/4.
                Dim denominator As Integer = Math.Max(2, denominatorRandom(MyMath.Utilities.GetRandomCounter200()))
                valueSet.MixedNumber = New Fraction(MyRandom.Next(1, denominator), denominator, MyRandom.Next(low, RangeHigh + 1))
                If Not IsDuplicate(valueSet.MixedNumber) Then Exit For
                If i = 1000 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next
        ' ShowDuplicates is only ever set here, never cleared.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Function IsDuplicate(ByVal mixedNumber As Fraction) As Boolean
        For Each valueSet As MixedToImproperValueSet In ValueSets
            ' All three parts are compared as stored, so 1 2/4 and 1 1/2 count as different.
            If valueSet.MixedNumber.CardinalNumber = mixedNumber.CardinalNumber AndAlso valueSet.MixedNumber.Numerator = mixedNumber.Numerator AndAlso valueSet.MixedNumber.Denominator = mixedNumber.Denominator Then Return True
        Next
        Return False
    End Function

    Protected Overrides Function CreateExercise(ByVal valueSet As MixedToImproperValueSet) As MixedToImproperExercise
        ' The lowest-terms choice is fixed into the exercise here, and the solution is worked out
        ' right away.
        Dim exercise As New MixedToImproperExercise(valueSet, AnswersInLowestTerms)
        exercise.CalculateSolution()
        Return exercise
    End Function

    ''' <summary>
    ''' The small font is 70% of the item font, as in the other fraction activities. The labels
    ''' keep it for drawing, so it is not disposed here.
    ''' </summary>
    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As MixedToImproperExercise)
        Dim itemFont As Font = Appearance.MyFont
        exercise.RefreshStructureFormat(itemFont, New Font(itemFont.FontFamily, CSng(itemFont.Size * 0.7), itemFont.Style), Appearance.MyColor, Appearance.MyKeyColor)
    End Sub

    ''' <summary>
    ''' The answer lines are as wide as the widest answer, and are set before the exercises are
    ''' measured.
    ''' </summary>
    Public Overrides Sub RefreshStructure()
        ' Each exercise is formatted first so that the answer label widths measured in the next
        ' loop use the current fonts.
        For Each exercise As MixedToImproperExercise In Items
            RefreshExerciseFormat(exercise)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        Dim width As Integer
        ' The width starts at 0 and becomes the widest answer label among all items.
        For Each exercise As Exercise In Items
            width = Math.Max(width, exercise.AcquireAnswerLabelWidth())
        Next
        For Each exercise As Exercise In Items
            ' Every exercise gets the same width, so the answer lines have equal length.
            exercise.AnswerLineWidth = width
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
        ' This runs in its own final pass, after every exercise has its line width and options.
        For Each exercise As MixedToImproperExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

#End Region

End Class
End Namespace
