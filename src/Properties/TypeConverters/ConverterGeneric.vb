Imports System.ComponentModel
Imports System.Globalization

Namespace Properties.TypeConverters
''' <summary>
''' Shows a value in the grid as its own text and takes no typed text back. The properties it
''' decorates are pipe lists such as "0|1|2", multi-line text or edit-button rows, so their values
''' only come from the property's editor or dialog and never from the grid's text box.
''' </summary>
Public Class ConverterGeneric
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
        Return False
    End Function

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As CultureInfo, value As Object, destinationType As Type) As Object
        If destinationType Is GetType(String) Then
            If value Is Nothing Then Return String.Empty
            Return value.ToString()
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
End Namespace
