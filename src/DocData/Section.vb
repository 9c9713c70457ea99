' Forms the base for document sections. A section holds an ordered element collection and uses
' ActiveDataElementIndex as a cursor for inserting, pasting and moving elements. Every insert or
' move stamps the element with this section's Index and the active segment column, and leaves the
' cursor on that element. Clone deep-copies the elements, border and padding into a section object
' supplied by the caller. Dispose disposes the element collection.
Imports System.ComponentModel
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports System.Drawing.Design
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>
''' MustInherit base class that represents a section.
''' </summary>
Public MustInherit Class Section
    Inherits DocObject

#Region "Declarations"
    ''' <summary>
    ''' Makes repeated Dispose calls dispose the element collection only once.
    ''' </summary>
    Private disposedValue As Boolean

#End Region

#Region "Properties"
    Public Property SectionType As SectionTypeEnumeration
    Public Property ColumnType As String = String.Empty
    Public Property PageStart As Integer
    Public Property ActiveSegmentIndex As Integer
    Public Property ActiveSegmentColumnIndex As Integer

    <Browsable(True)>
    <ForceEditor()>
    <Editor(GetType(Properties.Editors.EditorColor), GetType(UITypeEditor))>
    Public Property BackgroundColor As Color = Color.White

    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property RestartNumbering As Boolean

    <Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property StartOnNewPage As Boolean

    Public Property Padding As New PaddingProperties
    Public Property Border As New BorderProperties
    ''' <summary>
    ''' This is a read-only auto-property, so Clone and Dispose reach its backing field
    ''' _dataElements directly.
    ''' </summary>
    Public ReadOnly Property DataElements As New ElementCollection
    Public Property ActiveDataElementIndex As Integer

    ''' <summary>
    ''' Grid edits are limited to 0 through 100.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)>
    Public Property ColumnSpacing As Integer = 16

    ''' <summary>
    ''' Grid edits are limited to 20 through 80.
    ''' </summary>
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 20, 80)>
    Public Property ColumnWidth As Integer = 50


#End Region
    Protected Sub New()
        ObjectType = ObjectTypeEnumeration.Section
    End Sub

    ''' <summary>
    ''' Returns Nothing for an empty collection. Otherwise it assumes ActiveDataElementIndex is
    ''' within range.
    ''' </summary>
    Public Function AcquireActiveDataElement() As Element
        If DataElements.Count < 1 Then Return Nothing

        Return DataElements.Item(ActiveDataElementIndex)
    End Function

    ''' <summary>
    ''' Inserts just after the active element, or appends when the section is empty. The cursor then
    ''' takes newElement.Index, so later inserts follow it.
    ''' </summary>
    Public Sub ProcessNewElement(newElement As Element)
        If newElement Is Nothing Then Throw New ArgumentNullException(NameOf(newElement))
        Dim activeDataElement As Element = AcquireActiveDataElement()
        If activeDataElement IsNot Nothing Then
            DataElements.InsertAfter(activeDataElement.Index, newElement)
        Else
            DataElements.Add(newElement)
        End If

        newElement.SectionIndex = Index
        newElement.AssignedColumnIndex = ActiveSegmentColumnIndex
        ActiveDataElementIndex = newElement.Index
    End Sub

    ''' <summary>
    ''' For a non-empty section, PasteAfter inserts after the cursor and every other position
    ''' inserts before it. For an empty section the element is appended and position is ignored.
    ''' </summary>
    Public Sub PasteNewElement(newElement As Element, position As PastePositionEnumeration)
        If newElement Is Nothing Then Throw New ArgumentNullException(NameOf(newElement))

        If DataElements.Count > 0 Then
            If position = PastePositionEnumeration.PasteAfter Then
                DataElements.InsertAfter(ActiveDataElementIndex, newElement)
            Else
                DataElements.InsertBefore(ActiveDataElementIndex, newElement)
            End If
        Else
            DataElements.Add(newElement)
        End If

        newElement.SectionIndex = Index
        newElement.AssignedColumnIndex = ActiveSegmentColumnIndex
        ActiveDataElementIndex = newElement.Index
    End Sub

    ''' <summary>
    ''' Moves a clone rather than the original object. For example, with [A,B,C,D,E] and the cursor
    ''' at 3, removing D and inserting before index 2 gives [A,B,D',C,E], with the cursor at 2 on
    ''' D'.
    ''' </summary>
    Public Function MoveElementUp() As Boolean
        If ActiveDataElementIndex = 0 Then Return False

        Dim element As Element = DirectCast(DataElements.Item(ActiveDataElementIndex).Clone(), Element)
        DataElements.RemoveAt(ActiveDataElementIndex)
        ActiveDataElementIndex -= 1
        DataElements.InsertBefore(ActiveDataElementIndex, element)
        element.SectionIndex = Index
        element.AssignedColumnIndex = ActiveSegmentColumnIndex
        Return True
    End Function

    Public Function MoveElementDown() As Boolean

        ' This also covers an empty collection, where Count - 1 is -1. For example, with
        ' [A,B,C,D,E] and the cursor at 1, the method yields [A,C,B',D,E] with the cursor at 2.
        If ActiveDataElementIndex >= DataElements.Count - 1 Then Return False

        Dim element As Element = DirectCast(DataElements.Item(ActiveDataElementIndex).Clone, Element)
        DataElements.RemoveAt(ActiveDataElementIndex)
        DataElements.InsertAfter(ActiveDataElementIndex, element)
        ActiveDataElementIndex += 1
        element.SectionIndex = Index
        element.AssignedColumnIndex = ActiveSegmentColumnIndex
        Return True
    End Function

    ''' <summary>
    ''' The caller passes an already-copied section, and this method replaces the collection, border
    ''' and padding it would otherwise share with the original. Each element is copied through its
    ''' own Clone.
    ''' </summary>
    Public Overloads Function Clone(clonedSection As Section) As Section
        If clonedSection Is Nothing Then Throw New ArgumentNullException(NameOf(clonedSection))

        Dim clonedCollection As New ElementCollection

        'Loop through each element in the original, make a clone and add to the cloned collection.
        For Each element As Element In DataElements
            clonedCollection.Add(DirectCast(element.Clone, Element))
        Next

        clonedSection._dataElements = clonedCollection
        clonedSection.Border = DirectCast(Border.Clone(), BorderProperties)
        clonedSection.Padding = DirectCast(Padding.Clone(), PaddingProperties)

        Return clonedSection
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The base Dispose runs in Finally, so it still runs if disposing the collection throws.
        Try
            If Not disposedValue Then
                If disposing Then
                    If _dataElements IsNot Nothing Then _dataElements.Dispose()
                End If
                disposedValue = True
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
