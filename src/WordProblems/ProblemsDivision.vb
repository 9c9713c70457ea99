Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace WordProblems
    ''' <summary>
    ''' Worksheet of division word problems: each fills one of the default templates with two
    ''' numbers and their quotient, names and an object, and asks for the number it leaves out.
    ''' </summary>
    Public Class ProblemsDivision
        Inherits BasicOpsProblems(Of ProblemsDivisionValueSet, ProblemsDivisionExercise)

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
        Public Overrides Property FirstValueMin As Integer = 2

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
        Public Overrides Property FirstValueMax As Integer = 10

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
        Public Overrides Property SecondValueMin As Integer = 2

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
        Public Overrides Property SecondValueMax As Integer = 10

        Public Sub New()
            MyBase.New("WordProblems.ProblemsDivision", "Word Problems - Division", "Quotient", "Divisor", 1, _
                       AddressOf ProblemsDivisionUtilities.GetDefaultTemplates, AddressOf ProblemsDivisionUtilities.GetSafetyProblemTemplate)
        End Sub

        ''' <summary>
        ''' From the two numbers drawn: the dividend is the divisor times the quotient, so it divides without remainder.
        ''' </summary>
        Protected Overrides Sub SetValues(ByVal valueSet As ProblemsDivisionValueSet, ByVal first As Integer, ByVal second As Integer)
            ' Value1 is the divisor and Value2 the dividend, as GetProblemText reads them.
            valueSet.Value1 = second
            valueSet.Value2 = first * second
            valueSet.Result = first
        End Sub

    End Class
End Namespace
