' Holds five independent Boolean switches for the shape of generated graph data (arc, reverse arc,
' ascending, descending and random), shows them as checkbox rows in a SmartPropertyGrid, and saves
' them to XML. The grid reaches each flag by its property name as a string, so renaming a property
' means changing the matching AppendProperty call too. Nothing here keeps the flags mutually
' exclusive, and the constructor turns on Arc only. Saving goes through XmlUtilities, while
' ReadProperties leaves the flags untouched.
Option Strict On
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath
Imports Keyoti.RapidSpell
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.GraphFunctions
Imports VisualHint.SmartPropertyGrid

Namespace MakeABarGraph
Public Class GraphProgressions
    Implements IDisposable


#Region "Declarations"

    Private _random As Boolean
    Private _arc As Boolean
    Private _reverseArc As Boolean
    Private _ascending As Boolean
    Private _descending As Boolean 
#End Region

#Region "New and Finalize"

    ''' <summary>
    ''' Both display strings are empty, so the grid shows a bare checkbox with no text beside it for
    ''' either True or False; every flag carries the same attribute.
    ''' </summary>
    <BrowsableAttribute(True), PropertyValueDisplayedAsAttribute(New String() {"", ""})>
    Public Property Random() As Boolean
        Get
            Return _random
        End Get
        Set(value As Boolean)
            _random = value
        End Set
    End Property

    <BrowsableAttribute(True), PropertyValueDisplayedAsAttribute(New String() {"", ""})>
    Public Property Arc() As Boolean
        Get
            Return _arc
        End Get
        Set(value As Boolean)
            _arc = value
        End Set
    End Property

    <BrowsableAttribute(True), PropertyValueDisplayedAsAttribute(New String() {"", ""})>
    Public Property ReverseArc() As Boolean
        Get
            Return _reverseArc
        End Get
        Set(value As Boolean)
            _reverseArc = value
        End Set
    End Property

    <BrowsableAttribute(True), PropertyValueDisplayedAsAttribute(New String() {"", ""})>
    Public Property Ascending() As Boolean
        Get
            Return _ascending
        End Get
        Set(value As Boolean)
            _ascending = value
        End Set
    End Property

    <BrowsableAttribute(True), PropertyValueDisplayedAsAttribute(New String() {"", ""})>
    Public Property Descending() As Boolean
        Get
            Return _descending
        End Get
        Set(value As Boolean)
            _descending = value
        End Set
    End Property
     
    ''' <summary>
    ''' Appends a "Graph Progressions" subcategory under categoryEnum, with one checkbox row per
    ''' flag inside it. The fifth argument of AppendProperty is the bound property name and must
    ''' match a public property exactly, while the third is only the caption shown.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator)

     Dim categoryHandle As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim propHandle As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            categoryHandle = propGrid.AppendSubCategory(categoryEnum, 1, "Graph Progressions")

            propHandle = propGrid.AppendProperty(categoryHandle, 2, "Arc", Me, "Arc", "")
            propHandle.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propHandle.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            ' Image indexes run from 3 to 7 in row order, Arc through Random, so a reordered row
            ' should keep its index with its flag.
            propHandle.Property.ImageIndex = 3
            ' All five rows share this tag, so the tag alone cannot tell which flag changed.
            propHandle.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propHandle.Property.Comment = "Data progresses in an arc."

            propHandle = propGrid.AppendProperty(categoryHandle, 2, "Reverse Arc", Me, "ReverseArc", "")
            propHandle.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propHandle.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            propHandle.Property.ImageIndex = 4
            propHandle.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propHandle.Property.Comment = "Data progresses in a reverse arc."

            propHandle = propGrid.AppendProperty(categoryHandle, 2, "Ascending", Me, "Ascending", "")
            propHandle.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propHandle.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            propHandle.Property.ImageIndex = 5
            propHandle.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propHandle.Property.Comment = "Data progresses in an ascending line."

            propHandle = propGrid.AppendProperty(categoryHandle, 2, "Descending", Me, "Descending", "")
            propHandle.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propHandle.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            propHandle.Property.ImageIndex = 6
            propHandle.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propHandle.Property.Comment = "Data progresses in a descending line."

            ' Random is appended last, so it is the bottom row even though its property is
            ' declared first.
            propHandle = propGrid.AppendProperty(categoryHandle, 2, "Random", Me, "Random", "")
            propHandle.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propHandle.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            propHandle.Property.ImageIndex = 7
            propHandle.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propHandle.Property.Comment = "Data is random."

    End Sub

    ''' <summary>
    ''' Only Arc is set; the other four flags start False from Boolean defaults, so a new instance
    ''' shows Arc alone checked.
    ''' </summary>
    Sub New()
      'default to arc
        _arc = True

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' A Nothing writer is returned unchanged with nothing written. Otherwise the writer returned
    ''' by XmlUtilities.WriteProperties is handed back, under the element name "DataProgressions"
    ''' rather than the class name.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer = XmlUtilities.WriteProperties(writer, Me, "DataProgressions")

        End If
        Return writer
    End Function

    ''' <summary>
    ''' The navigator is not read and True is always returned, so after loading the flags keep the
    ''' values they already had, which is Arc alone for a new instance.
    ''' </summary>
    Public Function ReadProperties(ByVal navigator As XPathNavigator) As Boolean

        Return True
    End Function
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' No resources are held, so disposing only records the call in disposedValue, and later
        ' calls change nothing.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
