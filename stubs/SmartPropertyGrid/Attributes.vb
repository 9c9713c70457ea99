' Stand-in for the VisualHint SmartPropertyGrid library: the attributes that the program puts on
' the properties it shows in the grid.
Imports System.ComponentModel

Namespace VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' Makes the grid edit the property with the UITypeEditor of its Editor attribute.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class ForceEditorAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' The strings the grid shows for the values of an enumeration (in member order) or a Boolean
    ''' (True, then False).
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class PropertyValueDisplayedAsAttribute
        Inherits Attribute

        Private ReadOnly _strings As String()

        Public Sub New(ByVal ParamArray strings As String())
            _strings = strings
        End Sub

        Friend ReadOnly Property Strings As String()
            Get
                Return _strings
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Names a validator type and the arguments of its constructor; the grid refuses a value that
    ''' the validator refuses.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property, AllowMultiple:=True)>
    Public NotInheritable Class PropertyValidatorAttribute
        Inherits Attribute

        Private ReadOnly _validatorType As Type
        Private ReadOnly _arguments As Object()

        Public Sub New(ByVal validatorType As Type, ByVal ParamArray arguments As Object())
            _validatorType = validatorType
            _arguments = arguments
        End Sub

        Friend Function CreateValidator() As PropertyValidatorMinMax
            Return TryCast(Activator.CreateInstance(_validatorType, _arguments), PropertyValidatorMinMax)
        End Function
    End Class

    ''' <summary>
    ''' Accepts a number from Min to Max, both included.
    ''' </summary>
    Public Class PropertyValidatorMinMax

        Private ReadOnly _min As Decimal
        Private ReadOnly _max As Decimal

        Public Sub New(ByVal min As Object, ByVal max As Object)
            _min = Convert.ToDecimal(min)
            _max = Convert.ToDecimal(max)
        End Sub

        Friend Function Check(ByVal value As Object) As Boolean
            Dim number As Decimal
            Try
                number = Convert.ToDecimal(value)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                Return False
            End Try
            Return number >= _min AndAlso number <= _max
        End Function
    End Class

End Namespace
