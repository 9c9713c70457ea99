Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports VisualHint.SmartPropertyGrid

Namespace ConsumerMath
    ''' <summary>
    ''' Worksheet of wages word problems: each asks for the gross pay, the net pay, the hourly
    ''' rate, the hours worked, the deduction rate or the amount deducted.
    ''' </summary>
    Public Class Wages
        Inherits WordProblemExerciseSet(Of WagesValueSet, WagesExercise)

        ''' <summary>
        ''' One template per unknown, indexed by the value set's SolveFor (0 gross pay, 1 net pay,
        ''' 2 hourly rate, 3 hours worked, 4 deduction rate, 5 deduction amount).
        ''' </summary>
        Private Shared ReadOnly Templates As String() = {
            "<nm1> works <hw> at <hr> an hour. What is his gross pay?",
            "<nf1> works <hw> at <hr> an hour, and <dr> of her pay is deducted. What is her net pay?",
            "<n1> earns <gp> for working <hw>. What is the hourly rate?",
            "<nf1> earns <hr> an hour. How long does she have to work to earn <gp>?",
            "<nm1> earns <gp>, and his net pay is <np>. What percent of his pay is deducted?",
            "<nf1> earns <gp>, and <dr> of her pay is deducted. How much is deducted?"}

        ''' <summary>
        ''' Hours worked, in whole hours.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 80)>
        Public Property MinHours As Integer = 10

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 80)>
        Public Property MaxHours As Integer = 40

        ''' <summary>
        ''' Hourly rates in whole currency units.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 200)>
        Public Property MinHourlyRate As Integer = 8

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 200)>
        Public Property MaxHourlyRate As Integer = 20

        ''' <summary>
        ''' Deduction rates in whole percents.
        ''' </summary>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 90)>
        Public Property MinDeductionRate As Integer = 10

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 90)>
        Public Property MaxDeductionRate As Integer = 30

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            AppendRange(propGrid, initialProperty, "Hours Worked", "MinHours", "MaxHours", "the hours worked. Valid values: 1 to 80")
            AppendRange(propGrid, initialProperty, "Hourly Rate", "MinHourlyRate", "MaxHourlyRate", "the hourly rate, in whole currency units. Valid values: 1 to 200")
            AppendRange(propGrid, initialProperty, "Deduction Rate", "MinDeductionRate", "MaxDeductionRate", "the part of the pay deducted, in percent. Valid values: 1 to 90")
            GetFinalProperties(propGrid)
        End Sub

        Public Sub New()
            ElementName = "ConsumerMath.Wages"
            Name = "Wages"
        End Sub

        ''' <summary>
        ''' The templates are taken in turn, so every unknown comes up; hours, rate and deduction
        ''' are drawn from their ranges (a minimum above its maximum comes down to it), and the
        ''' names from the default word-problem names.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim minHours As Integer = CheckMinValue(Me.MinHours, Me.MaxHours)
            Dim minHourlyRate As Integer = CheckMinValue(Me.MinHourlyRate, Me.MaxHourlyRate)
            Dim minDeductionRate As Integer = CheckMinValue(Me.MinDeductionRate, Me.MaxDeductionRate)
            Dim defaultNames As TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetDefaultNames()
            Dim names As TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(defaultNames, "mixed")
            Dim maleNames As TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(defaultNames, "male")
            Dim femaleNames As TCollection(Of WordProblems.ProblemName) = WordProblems.ProblemUtilities.GetActiveNamesCollection(defaultNames, "female")
            Me.ValueSets.Clear()
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New WagesValueSet
                valueSet.ItemIndex = i
                valueSet.SolveFor = i Mod Templates.Length
                valueSet.ProblemTemplate = Templates(valueSet.SolveFor)
                valueSet.HoursWorked = MyRandom.Next(minHours, Me.MaxHours + 1)
                valueSet.HourlyRate = MyRandom.Next(minHourlyRate, Me.MaxHourlyRate + 1)
                valueSet.DeductionRate = MyRandom.Next(minDeductionRate, Me.MaxDeductionRate + 1)
                valueSet.Name1 = names(MyRandom.Next(names.Count)).Name
                valueSet.NameMale1 = maleNames(MyRandom.Next(maleNames.Count)).Name
                valueSet.NameFemale1 = femaleNames(MyRandom.Next(femaleNames.Count)).Name
                valueSet.CreateQuestion()
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

    End Class
End Namespace
