Imports System.ComponentModel

Namespace Properties.TypeConverters
''' <summary>
''' Limits ExercisesPerRow to "Auto", "1" or "2" for activities whose exercises are too wide for
''' more than two per row. Only these choices are offered, and no other text is accepted.
''' </summary>
Public Class ConverterQuestionsPerRowLimited2
    Inherits StringConverter

    Public Overrides Function GetStandardValuesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(New String() {"Auto", "1", "2"})
    End Function
End Class
End Namespace
