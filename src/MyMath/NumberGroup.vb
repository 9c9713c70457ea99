Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace MyMath
    ''' <summary>
    ''' The numbers of one exercise (addends, factors, dividend and divisor...) and its solution.
    ''' Operation is 0 addition, 1 subtraction, 2 multiplication, 3 division.
    ''' </summary>
    Public Class NumberGroup
        Implements ICloneable

        ''' <summary>
        ''' Numbers hands out this collection object itself, so callers add and change numbers in
        ''' place. Only Clone ever replaces it.
        ''' </summary>
        Private _numbers As New TCollection(Of Number)
        ''' <summary>
        ''' Solution is read-only, so callers change this one instance and never swap it out.
        ''' </summary>
        Private _solution As New Number
        Private _operation As Integer
        Private _verticalOrientation As Boolean

#Region "Properties"

        Public ReadOnly Property Numbers() As TCollection(Of Number)
            Get
                Return _numbers
            End Get
        End Property

        Public ReadOnly Property Solution() As Number
            Get
                Return _solution
            End Get
        End Property

        Public Property Operation() As Integer
            Get
                Return _operation
            End Get
            Set(ByVal value As Integer)
                ' No range check is made, so values outside 0 to 3 are stored as given.
                _operation = value
            End Set
        End Property

        Public Property VerticalOrientation() As Boolean
            Get
                Return _verticalOrientation
            End Get
            Set(ByVal value As Boolean)
                _verticalOrientation = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' The copy has its own numbers and solution.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies Operation and VerticalOrientation but shares the two
            ' reference fields. The next two lines give the copy its own clones of them. Without
            ' that step, adding numbers to the copy would also change the original.
            Dim copy As NumberGroup = CType(Me.MemberwiseClone(), NumberGroup)
            copy._numbers = CType(_numbers.Clone(), TCollection(Of Number))
            copy._solution = CType(_solution.Clone(), Number)
            Return copy
        End Function

#End Region
    End Class
End Namespace
