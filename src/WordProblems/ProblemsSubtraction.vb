Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace WordProblems
    ''' <summary>
    ''' Worksheet of subtraction word problems: each fills one of the default templates with two
    ''' numbers and their difference, names and an object, and asks for the number it leaves out.
    ''' </summary>
    Public Class ProblemsSubtraction
        Inherits BasicOpsProblems(Of ProblemsSubtractionValueSet, ProblemsSubtractionExercise)

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property FirstValueMin As Integer = 10

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property FirstValueMax As Integer = 20

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property SecondValueMin As Integer = 1

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property SecondValueMax As Integer = 10

        Public Sub New()
            MyBase.New("WordProblems.ProblemsSubtraction", "Word Problems - Subtraction", "Minuend", "Subtrahend", 0, _
                       AddressOf ProblemsSubtractionUtilities.GetDefaultTemplates, AddressOf ProblemsSubtractionUtilities.GetSafetyProblemTemplate)
        End Sub

        ''' <summary>
        ''' From the two numbers drawn: the larger of the two numbers drawn is the minuend, so the difference is never negative.
        ''' </summary>
        Protected Overrides Sub SetValues(ByVal valueSet As ProblemsSubtractionValueSet, ByVal first As Integer, ByVal second As Integer)
            valueSet.Value1 = Math.Max(first, second)
            valueSet.Value2 = Math.Min(first, second)
            valueSet.Result = valueSet.Value1 - valueSet.Value2
        End Sub

    End Class
End Namespace
