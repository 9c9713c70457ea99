Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports VisualHint.SmartPropertyGrid

Namespace ConsumerMath
    ''' <summary>
    ''' Worksheet of simple-interest word problems: each asks for the interest, the balance, the
    ''' principal, the time or the rate, from whole-number rates and years.
    ''' </summary>
    Public Class SimpleInterest
        Inherits WordProblemExerciseSet(Of SimpleInterestValueSet, SimpleInterestExercise)

        ''' <summary>
        ''' One template per unknown, indexed by the value set's SolveFor (0 interest, 1 principal,
        ''' 2 time, 3 rate, 4 balance).
        ''' </summary>
        Private Shared ReadOnly Templates As String() = {
            "What is the simple interest on <p> invested for <t> at <r> per year?",
            "What amount invested at <r> simple interest per year earns <i> in <t>?",
            "How long does it take <p> invested at <r> simple interest per year to earn <i>?",
            "At what yearly rate of simple interest does <p> earn <i> in <t>?",
            "<p> is invested at <r> simple interest per year. What is the balance after <t>?"}

        ''' <summary>
        ''' The principal is drawn between the min and max, in whole currency units; the validator
        ''' keeps both within 1 to 1000000.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000000)>
        Public Property MinPrincipal As Integer = 100

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 1000000)>
        Public Property MaxPrincipal As Integer = 5000

        ''' <summary>
        ''' When set, each drawn principal gets 0 to 99 random cents added.
        ''' </summary>
        <Browsable(True), PropertyValueDisplayedAs("", "")>
        Public Property PrincipalShowCents As Boolean

        ''' <summary>
        ''' Yearly rates in whole percents.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 50)>
        Public Property MinRate As Integer = 1

        ''' <summary>
        ''' Upper end of the rate range, 1 to 50 percent; it is included in the draw.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 50)>
        Public Property MaxRate As Integer = 10

        ''' <summary>
        ''' Times in whole years.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
        Public Property MinTime As Integer = 1

        ''' <summary>
        ''' Upper end of the time range, 1 to 9 years; it is included in the draw.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9)>
        Public Property MaxTime As Integer = 5

        ''' <summary>
        ''' Builds the editor rows between GetInitialProperties and GetFinalProperties. A Nothing
        ''' grid throws before anything is added.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            AppendRange(propGrid, initialProperty, "Principal", "MinPrincipal", "MaxPrincipal", "the amount invested, in whole currency units. Valid values: 1 to 1000000")
            ' The cents switch is a checkbox row, tagged ExerciseSetGenerate like the range rows'
            ' peers.
            Dim showCents As PropertyEnumerator = propGrid.AppendProperty(initialProperty, 2, "Principal Shows Cents", Me, "PrincipalShowCents", "")
            showCents.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            showCents.Property.Value.Look = New PropertyCheckboxLook
            showCents.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            showCents.Property.Comment = "Determines whether the principal includes cents."
            AppendRange(propGrid, initialProperty, "Rate", "MinRate", "MaxRate", "the yearly interest rate in percent. Valid values: 1 to 50")
            AppendRange(propGrid, initialProperty, "Time", "MinTime", "MaxTime", "the time in years. Valid values: 1 to 9")
            GetFinalProperties(propGrid)
        End Sub

        ''' <summary>
        ''' ElementName and Name are fixed for this worksheet type.
        ''' </summary>
        Public Sub New()
            ElementName = "ConsumerMath.SimpleInterest"
            Name = "Simple Interest"
        End Sub

        ''' <summary>
        ''' The templates are taken in turn, so every unknown comes up; principal, rate and time are
        ''' drawn from their ranges (a minimum above its maximum comes down to it).
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            ' Only local copies of the minimums are corrected, so a user's min above max stays in
            ' the property while generation uses the fixed value.
            Dim minPrincipal As Integer = CheckMinValue(Me.MinPrincipal, Me.MaxPrincipal)
            Dim minRate As Integer = CheckMinValue(Me.MinRate, Me.MaxRate)
            Dim minTime As Integer = CheckMinValue(Me.MinTime, Me.MaxTime)
            ' Old value sets are dropped so the worksheet holds exactly NumberOfExercises new
            ' ones.
            Me.ValueSets.Clear()
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New SimpleInterestValueSet
                valueSet.ItemIndex = i
                ' Cycling through the templates gives, for 7 exercises, SolveFor 0, 1, 2, 3, 4, 0,
                ' 1.
                valueSet.SolveFor = i Mod Templates.Length
                valueSet.ProblemTemplate = Templates(valueSet.SolveFor)
                valueSet.PrincipalShowCents = Me.PrincipalShowCents
                ' Random.Next excludes its upper bound, hence the +1. With the defaults this
                ' yields 100 to 5000 inclusive.
                valueSet.Principal = MyRandom.Next(minPrincipal, Me.MaxPrincipal + 1)
                ' A draw of 37 adds 0.37, as a Decimal division, so the principal can reach
                ' MaxPrincipal plus 0.99.
                If Me.PrincipalShowCents Then valueSet.Principal += MyRandom.Next(100) / 100D
                valueSet.Rate = MyRandom.Next(minRate, Me.MaxRate + 1)
                valueSet.Time = MyRandom.Next(minTime, Me.MaxTime + 1)
                ' The question is built only after every value it needs has been set.
                valueSet.CreateQuestion()
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

    End Class
End Namespace
