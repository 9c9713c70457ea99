Imports Microsoft.VisualBasic.FileIO

Namespace DocData
''' <summary>
''' Represents the class containing the entire document.
''' </summary>
''' <remarks>
''' <para>A documents key sections include the following: 1) Title Group (title 
''' name, author, book etc. 2) Sections - each activity is a section.</para>
''' </remarks>
Public Class DocumentData
    Implements ICloneable, IDisposable

#Region "Constructors"
    ''' <summary>
    ''' Instantiates a new instance of <see cref="T:DocumentData"/> class.
    ''' </summary>
    Public Sub New()
        ' The collection is created here and Close only clears it, so Sections is never Nothing
        ' while the instance is alive.
        _sections = New SectionCollection
    End Sub
#End Region

#Region " Public properties "

#Region " Index "

    ''' <summary>
    ''' Gets and sets the index of the active Section.
    ''' </summary>
    ''' <value>An <see cref="System.Int32">integer</see> value.</value>
    Public Property ActiveDataSectionIndex() As Integer
        Get
            Return _activeDataSectionIndex
        End Get
        Set(ByVal value As Integer)
            _activeDataSectionIndex = value
        End Set
    End Property

#End Region

#Region "SelectedObject"

    ''' <summary>
    ''' <para>Gets and sets the reference to the currently selected object. </para>
    ''' <example>
    ''' In Workspace class, the Undo/Redo logic performs a reset only if the user has clicked on a 
    ''' new object.  We don't want to reset the logic if the user clicks the SAME object.  When 
    ''' user clicks on the work area, the ClickWorkArea sub checks whether the currently selected 
    ''' object is not the same.
    ''' </example>
    ''' </summary>
    ''' <value>A <seealso cref="DocObject">DocObject</seealso> reference.</value>
    Public Property SelectedObject() As DocObject
        Get
            Return _selectedObject
        End Get
        Set(ByVal value As DocObject)
            _selectedObject = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Gets the reference to the <see cref="Me._Sections">Sections</see> in the document data.
    ''' </summary>
    ''' <value>The reference to the <see cref="Me._Sections">Sections</see>. This variable should never be Nothing.</value>
    Public ReadOnly Property Sections() As SectionCollection
        Get
            Return _sections
        End Get
    End Property

    ''' <summary>
    ''' Gets and sets the type of document
    ''' </summary>
    ''' <value>A <see cref="MyDocumentProperties"></see> instance.</value>
    Public Property Properties() As MyDocumentProperties
        Get
            Return _properties
        End Get
        Set(ByVal value As MyDocumentProperties)
            _properties = value
        End Set
    End Property

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Performs a deep copy of all the document data properties
    ''' </summary>
    ''' <returns>A DocumentData object containing a copy of the current Document.
    ''' </returns>
    ''' <remarks>
    ''' This method is used by cut, copy, and paste.  Caller is responsible for untangling the form data and document data.
    ''' </remarks>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies the index and the disposed flag. Each reference field is then
        ' replaced below so the copy shares none of the original's objects.
        Dim c As DocumentData = CType(Me.MemberwiseClone, DocumentData)
        If SelectedObject IsNot Nothing Then
            ' The selected object is cloned on its own, apart from the sections, so the copy's
            ' SelectedObject does not point into the copy's sections.
            c.SelectedObject = CType(Me.SelectedObject.Clone, DocObject)
        End If

        ' Properties must not be Nothing here. Close sets it to Nothing, so a closed document
        ' cannot be cloned.
        c.Properties = CType(Me.Properties.Clone, MyDocumentProperties)

        ' A new collection lets sections be added to or removed from the copy without touching the
        ' original's list.
        Dim sList As New SectionCollection
        ' clone the sections
        For Each section As Section In Me.Sections
            'Create a copy of a section and add the copy
            sList.Add(CType(section.Clone(), Section))
        Next

        'Add the cloned section(s) to the cloned data list (form data)
        c._sections = sList

        Return c
    End Function

    ''' <summary>
    ''' Close clears the sections without disposing them, and leaves Properties Nothing until a new
    ''' instance is assigned.
    ''' </summary>
    Public Sub Close()
        'Clear the sections
        Sections.Clear()

        'clear the selected object
        SelectedObject = Nothing

        'Clear the type of document
        Properties = Nothing
    End Sub

#End Region

#Region " I Disposable implementation "

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only managed objects are released, and only when called from Dispose(). A
                ' repeated call does nothing.
                If Me._selectedObject IsNot Nothing Then
                    ' Dispose managed resources.
                    Me._selectedObject.Dispose()
                End If

                If Me._sections IsNot Nothing Then
                    Me._sections.Dispose()
                End If

            End If
        End If
        ' The flag is set even when disposing is False, so a later Dispose(True) will not release
        ' the objects.
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Release resources allocated by the instance of this class.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region
    Private _activeDataSectionIndex As Integer

    Private _selectedObject As DocObject

    Private _sections As SectionCollection

    ''' <summary>
    ''' Properties starts as a new instance, so Clone works on a fresh document.
    ''' </summary>
    Private _properties As New MyDocumentProperties
    Private disposedValue As Boolean ' To detect redundant calls
End Class
End Namespace
