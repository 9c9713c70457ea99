Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace WordProblems
    ''' <summary>
    ''' Worksheet of addition word problems: each fills one of the default templates with two
    ''' numbers and their sum, names and an object, and asks for the number it leaves out.
    ''' </summary>
    Public Class ProblemsAddition
        Inherits BasicOpsProblems(Of ProblemsAdditionValueSet, ProblemsAdditionExercise)

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property FirstValueMin As Integer = 1

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property FirstValueMax As Integer = 20

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property SecondValueMin As Integer = 1

        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 9999)>
        Public Overrides Property SecondValueMax As Integer = 20

        Public Sub New()
            MyBase.New("WordProblems.ProblemsAddition", "Word Problems - Addition", "First Addend", "Second Addend", 0, _
                       AddressOf ProblemsAdditionUtilities.GetDefaultTemplates, AddressOf ProblemsAdditionUtilities.GetSafetyProblemTemplate)
        End Sub

        ''' <summary>
        ''' From the two numbers drawn: the two addends and their sum.
        ''' </summary>
        Protected Overrides Sub SetValues(ByVal valueSet As ProblemsAdditionValueSet, ByVal first As Integer, ByVal second As Integer)
            valueSet.Value1 = first
            valueSet.Value2 = second
            valueSet.Result = first + second
        End Sub

    End Class
End Namespace
