Namespace AdvancedOps
''' <summary>
''' One parsed piece of a multiple-operations question: a number, an exponent, a bracket or an
''' operator, with its text. The Algebra namespace has its own ParseComponent, typed by
''' AlgebraComponentTypeEnumeration.
''' </summary>
Public Class ParseComponent
    Implements ICloneable

#Region "Property variables"
    Private _parseType As AdvancedOpsComponentTypeEnumeration
    Private _value As String = String.Empty
#End Region

#Region "Properties"
    Public Property ParseType As AdvancedOpsComponentTypeEnumeration
        Get
            Return _parseType
        End Get
        Set(value As AdvancedOpsComponentTypeEnumeration)
            _parseType = value
        End Set
    End Property

    Public Property Value As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New()

    End Sub

    Public Sub New(type As AdvancedOpsComponentTypeEnumeration, value As String)
        ParseType = type
        Me.Value = value
    End Sub
#End Region

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
End Namespace
