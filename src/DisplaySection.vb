''' <summary>
''' Describes one section of the display and builds its columns from the section type when it is
''' constructed. The constructor first stores padding, border, spacing and color. It then calls one
''' of three layout helpers, which read Padding, Border and BackgroundColor back from the
''' properties, so those assignments must come before the Select Case. Each helper subtracts left
''' and right padding and twice the border line width from the page width to get a usable width,
''' then assigns that width to new DisplayColumns. Disposing the section calls Dispose on its column
''' collection.
''' </summary>
Public Class DisplaySection : Implements IDisposable

#Region " Fields "
    Private _sectionType As Enumerations.SectionTypeEnumeration
    Private _index As Integer
    Private _backgroundColor As Color = Color.White
    Private _padding As New Properties.Common.PaddingProperties
    Private _border As New Properties.Common.BorderProperties
    Private _columns As New MyCollections.TCollection(Of DisplayColumn)
    ''' <summary>
    ''' The default of 16 holds only until the constructor assigns the columnSpacing argument.
    ''' </summary>
    Private _columnSpacing As Integer = 16
    Private _beginOnNewPage As Boolean
#End Region

#Region " Constructors "
    Public Sub New(ByVal sectionType As Enumerations.SectionTypeEnumeration _
                   , ByVal pageWidth As Integer _
                   , ByVal padding As Properties.Common.PaddingProperties _
                   , ByVal border As Properties.Common.BorderProperties _
                   , ByVal columnSpacing As Integer _
                   , ByVal columnWidth As Integer _
                   , ByVal index As Integer _
                   , ByVal backgroundColor As Color _
                   , ByVal beginOnNewPage As Boolean)

        Me.SectionType = sectionType
        Me.Index = index
        Me.Padding = padding
        Me.Border = border
        Me.ColumnSpacing = columnSpacing
        Me.BackgroundColor = backgroundColor
        Me.BeginOnNewPage = beginOnNewPage

        ' A section type other than these three leaves Columns empty.
        Select Case sectionType
            Case Enumerations.SectionTypeEnumeration.OneColumn
                Me.OneColumn(pageWidth, index)
            Case Enumerations.SectionTypeEnumeration.TwoColumn
                Me.TwoColumn(pageWidth, index, columnSpacing, columnWidth)
            Case Enumerations.SectionTypeEnumeration.AutoColumn
                Me.AutoColumn(pageWidth, index, columnSpacing)
        End Select
    End Sub
#End Region

#Region " Properties "
    Public Property SectionType() As Enumerations.SectionTypeEnumeration
        Get
            Return _sectionType
        End Get
        Set(ByVal value As Enumerations.SectionTypeEnumeration)
            _sectionType = value
        End Set
    End Property
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property
    Public Property BackgroundColor() As Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal value As Color)
            _backgroundColor = value
        End Set
    End Property
    Public Property Padding() As Properties.Common.PaddingProperties
        Get
            Return _padding
        End Get
        Set(ByVal value As Properties.Common.PaddingProperties)
            _padding = value
        End Set
    End Property
    Public Property Border() As Properties.Common.BorderProperties
        Get
            Return _border
        End Get
        Set(ByVal value As Properties.Common.BorderProperties)
            _border = value
        End Set
    End Property
    Public ReadOnly Property Columns() As MyCollections.TCollection(Of DisplayColumn)
        Get
            Return _columns
        End Get
    End Property
    Public Property ColumnSpacing() As Integer
        Get
            Return _columnSpacing
        End Get
        Set(ByVal value As Integer)
            _columnSpacing = value
        End Set
    End Property
    Public Property BeginOnNewPage() As Boolean
        Get
            Return _beginOnNewPage
        End Get
        Set(ByVal value As Boolean)
            _beginOnNewPage = value
        End Set
    End Property
#End Region

#Region " Methods "
    Private Sub OneColumn(ByVal pageWidth As Integer, ByVal index As Integer)
        Dim NewColumn As New DisplayColumn
        Me.Columns.Add(NewColumn)
        ' Example: page width 800, padding 20 left and 20 right, border line width 2 gives 800 -
        ' 20 - 20 - 4 = 756.
        Me.Columns(0).Width = pageWidth - Me.Padding.Left - Me.Padding.Right - (Me.Border.LineWidth * 2)
        Me.Columns(0).SectionIndex = index
        Me.Columns(0).BackgroundColor = Me.BackgroundColor
    End Sub
    Private Sub TwoColumn(ByVal pageWidth As Integer, ByVal index As Integer, ByVal columnSpacing As Integer, ByVal columnWidth As Integer)
        For i As Integer = 0 To 1
            Dim NewColumn As New DisplayColumn
            Me.Columns.Add(NewColumn)
        Next
        ' Spacing is taken off once, as the gap between the two columns.
        Dim WorkingWidth As Integer = pageWidth - columnSpacing - Me.Padding.Left - Me.Padding.Right - (Me.Border.LineWidth * 2)
        ' columnWidth is the first column's percentage of the working width, and CInt rounds to
        ' nearest. With working width 740 and columnWidth 40, the first column gets 296. The
        ' second takes the remainder, 444, so the two always add up to the working width.
        Dim FirstColumnWidth As Integer = CInt(WorkingWidth * (columnWidth * 0.01))
        Dim SecondColumnWidth As Integer = WorkingWidth - FirstColumnWidth
        Me.Columns(0).Width = FirstColumnWidth
        Me.Columns(0).SectionIndex = index
        Me.Columns(0).BackgroundColor = Me.BackgroundColor
        Me.Columns(1).Width = SecondColumnWidth
        Me.Columns(1).SectionIndex = index
        Me.Columns(1).BackgroundColor = Me.BackgroundColor
    End Sub
    ''' <summary>
    ''' Creates a single column even though the working width below still deducts the column
    ''' spacing.
    ''' </summary>
    Private Sub AutoColumn(ByVal pageWidth As Integer, ByVal index As Integer, ByVal columnSpacing As Integer)
        Dim NewColumn As New DisplayColumn
        Me.Columns.Add(NewColumn)

        Dim WorkingWidth As Integer = pageWidth - columnSpacing - Me.Padding.Left - Me.Padding.Right - (Me.Border.LineWidth * 2)

        ' CInt rounds halves to even, so a working width of 741 gives 370.5, which becomes 370,
        ' and 743 gives 371.5, which becomes 372.
        Me.Columns(0).Width = CInt(WorkingWidth * 0.5)
        Me.Columns(0).SectionIndex = index
        Me.Columns(0).BackgroundColor = Me.BackgroundColor
    End Sub
#End Region

#Region " Dispose "
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the column collection is disposed here; Padding and Border are left
                ' untouched.
                _columns.Dispose()
            End If
        End If
        disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
