Imports System.ComponentModel
Imports System.Globalization

Namespace Properties.TypeConverters
''' <summary>
''' Limits ExercisesPerRow to "Auto", "1" or "2" for activities whose exercises are too wide for
''' more than two per row. Only these choices are offered, and other text such as "3" is refused.
''' </summary>
Public Class ConverterQuestionsPerRowLimited2
    Inherits StringConverter

    Private Shared ReadOnly Choices As String() = {"Auto", "1", "2"}

    Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(Choices)
    End Function

    ''' <summary>
    ''' Takes a choice written in any case and with spaces around it, and gives it back as listed,
    ''' so " auto" becomes "Auto".
    ''' </summary>
    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
        If TypeOf value Is String Then
            For Each choice As String In Choices
                If String.Equals(choice, CStr(value).Trim(), StringComparison.OrdinalIgnoreCase) Then Return choice
            Next
            Throw New ArgumentException("Exercises per row must be Auto, 1 or 2.")
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function
End Class
End Namespace
