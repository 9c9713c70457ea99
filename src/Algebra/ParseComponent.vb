' Holds one parsed algebra component: its own type, the types of its neighbours before and after
' it, a symbol flag, raw and display text, and integer group and level numbers. Each property is a
' plain get/set over a private field with no checks, so callers may set and read them in any
' order. Clone makes a member-wise copy that can be edited without affecting the original.
Namespace Algebra
''' <summary>
''' Represents an algebraic component in its parsed form. 
''' </summary>
Public Class ParseComponent
    Implements ICloneable

#Region "Property variables"
    Private _parseType As AlgebraComponentTypeEnumeration
    Private _leadingComponent As AlgebraComponentTypeEnumeration
    Private _followingComponent As AlgebraComponentTypeEnumeration
    Private _symbol As Boolean
    ''' <summary>
    ''' Both text fields start as empty strings rather than Nothing, so an unset component reads
    ''' back "" unless a caller assigns Nothing.
    ''' </summary>
    Private _value As String = String.Empty
    Private _displayValue As String = String.Empty
    Private _group As Integer
    Private _level As Integer
#End Region

#Region "Properties"
    Public Property ParseType As AlgebraComponentTypeEnumeration
        Get
            Return _parseType
        End Get
        Set(value As AlgebraComponentTypeEnumeration)
            _parseType = value
        End Set
    End Property

    Public Property LeadingComponent As AlgebraComponentTypeEnumeration
        Get
            Return _leadingComponent
        End Get
        Set(value As AlgebraComponentTypeEnumeration)
            _leadingComponent = value
        End Set
    End Property

    Public Property FollowingComponent As AlgebraComponentTypeEnumeration
        Get
            Return _followingComponent
        End Get
        Set(value As AlgebraComponentTypeEnumeration)
            _followingComponent = value
        End Set
    End Property

    Public Property Symbol As Boolean
        Get
            Return _symbol
        End Get
        Set(value As Boolean)
            _symbol = value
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

    Public Property DisplayValue As String
        Get
            Return _displayValue
        End Get
        Set(value As String)
            _displayValue = value
        End Set
    End Property


    Public Property Group As Integer
        Get
            Return _group
        End Get
        Set(value As Integer)
            _group = value
        End Set
    End Property

    ''' <summary>
    ''' Hierarchical grouping level of a component.
    ''' </summary>
    ''' <remarks>Higher level values bind more strongly. For example, an exponent will have higher levels that its base.</remarks>
    Public Property Level As Integer
        Get
            Return _level
        End Get
        Set(value As Integer)
            _level = value
        End Set
    End Property

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Leaves ParseType, LeadingComponent and FollowingComponent at the enumeration's zero value,
    ''' Symbol False, and Group and Level 0.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Sets only the type and raw text, while neighbours, group, level and DisplayValue keep their
    ''' defaults. Me.Value is needed because the parameter value hides the property of the same name
    ''' in case-insensitive Visual Basic.
    ''' </summary>
    Public Sub New(type As AlgebraComponentTypeEnumeration, value As String)
        ParseType = type
        Me.Value = value
    End Sub
#End Region

    Public Function Clone() As Object _
        Implements ICloneable.Clone

        ' Every field is an enumeration, Boolean, Integer or immutable String, so this shallow
        ' copy shares no mutable state with the source.
        Return CType(Me.MemberwiseClone, ParseComponent)

    End Function

End Class
End Namespace
