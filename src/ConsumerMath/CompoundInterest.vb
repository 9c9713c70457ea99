Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports VisualHint.SmartPropertyGrid

Namespace ConsumerMath
    ''' <summary>
    ''' Worksheet of compound-interest word problems: each asks for the interest or the balance,
    ''' from whole-number rates and years and interest compounded annually, semiannually,
    ''' quarterly or monthly.
    ''' </summary>
    Public Class CompoundInterest
        Inherits WordProblemExerciseSet(Of CompoundInterestValueSet, CompoundInterestExercise)

        ''' <summary>
        ''' The templates with the value set's SolveFor each asks for (0 interest, 4 balance).
        ''' </summary>
        Private Shared ReadOnly Templates As String() = {
            "<p> is invested at <r> per year compounded <c>. How much interest does it earn in <t>?",
            "<p> is invested at <r> per year compounded <c>. What is the balance after <t>?"}
        Private Shared ReadOnly TemplateSolveFor As Integer() = {0, 4}

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000000)>
        Public Property MinPrincipal As Integer = 100

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000000)>
        Public Property MaxPrincipal As Integer = 5000

        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property PrincipalShowCents As Boolean

        ''' <summary>
        ''' Yearly rates in whole percents.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 50)>
        Public Property MinRate As Integer = 1

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 50)>
        Public Property MaxRate As Integer = 10

        ''' <summary>
        ''' Times in whole years.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
        Public Property MinTime As Integer = 1

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
        Public Property MaxTime As Integer = 5

        ''' <summary>
        ''' Whether the compounding (annually, semiannually, quarterly or monthly) is drawn for each
        ''' problem; otherwise it is annual.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property MixedCompounding As Boolean = True

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            AppendRange(propGrid, initialProperty, "Principal", "MinPrincipal", "MaxPrincipal", "the amount invested, in whole currency units. Valid values: 1 to 1000000")
            Dim showCents As PropertyEnumerator = propGrid.AppendProperty(initialProperty, 2, "Principal Shows Cents", Me, "PrincipalShowCents", "")
            showCents.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            showCents.Property.Value.Look = New PropertyCheckboxLook
            showCents.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            showCents.Property.Comment = "Determines whether the principal includes cents."
            AppendRange(propGrid, initialProperty, "Rate", "MinRate", "MaxRate", "the yearly interest rate in percent. Valid values: 1 to 50")
            AppendRange(propGrid, initialProperty, "Time", "MinTime", "MaxTime", "the time in years. Valid values: 1 to 9")
            Dim mixed As PropertyEnumerator = propGrid.AppendProperty(initialProperty, 2, "Mixed Compounding", Me, "MixedCompounding", "")
            mixed.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            mixed.Property.Value.Look = New PropertyCheckboxLook
            mixed.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            mixed.Property.Comment = "Determines whether interest is compounded annually, semiannually, quarterly or monthly, drawn for each problem. When unchecked it is compounded annually."
            GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            ElementName = "ConsumerMath.CompoundInterest"
            Name = "Compound Interest"
        End Sub

        ''' <summary>
        ''' The templates are taken in turn, so both unknowns come up; principal, rate and time are
        ''' drawn from their ranges (a minimum above its maximum comes down to it).
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim minPrincipal As Integer = CheckMinValue(Me.MinPrincipal, Me.MaxPrincipal)
            Dim minRate As Integer = CheckMinValue(Me.MinRate, Me.MaxRate)
            Dim minTime As Integer = CheckMinValue(Me.MinTime, Me.MaxTime)
            Me.ValueSets.Clear()
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New CompoundInterestValueSet
                valueSet.ItemIndex = i
                valueSet.SolveFor = TemplateSolveFor(i Mod Templates.Length)
                valueSet.ProblemTemplate = Templates(i Mod Templates.Length)
                If Me.MixedCompounding Then valueSet.CompoundingRate = MyRandom.Next(4)
                valueSet.PrincipalShowCents = Me.PrincipalShowCents
                valueSet.Principal = MyRandom.Next(minPrincipal, Me.MaxPrincipal + 1)
                If Me.PrincipalShowCents Then valueSet.Principal += MyRandom.Next(100) / 100D
                valueSet.Rate = MyRandom.Next(minRate, Me.MaxRate + 1)
                valueSet.Time = MyRandom.Next(minTime, Me.MaxTime + 1)
                valueSet.CreateQuestion()
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

    End Class
End Namespace
