Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace WordProblems
    ''' <summary>
    ''' Worksheet of multiplication word problems: each fills one of the default templates with two
    ''' numbers and their product, names and an object, and asks for the number it leaves out.
    ''' </summary>
    Public Class ProblemsMultiplication
        Inherits BasicOpsProblems(Of ProblemsMultiplicationValueSet, ProblemsMultiplicationExercise)

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property FirstValueMin As Integer = 2

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property FirstValueMax As Integer = 10

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property SecondValueMin As Integer = 2

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property SecondValueMax As Integer = 10

        Public Sub New()
            MyBase.New("WordProblems.ProblemsMultiplication", "Word Problems - Multiplication", "Multiplicand", "Multiplier", 0, _
                       AddressOf ProblemsMultiplicationUtilities.GetDefaultTemplates, AddressOf ProblemsMultiplicationUtilities.GetSafetyProblemTemplate)
        End Sub

        ''' <summary>
        ''' From the two numbers drawn: the two factors and their product.
        ''' </summary>
        Protected Overrides Sub SetValues(ByVal valueSet As ProblemsMultiplicationValueSet, ByVal first As Integer, ByVal second As Integer)
            valueSet.Value1 = first
            valueSet.Value2 = second
            valueSet.Result = first * second
        End Sub

    End Class
End Namespace
