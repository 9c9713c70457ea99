Imports System.Xml

Namespace DocData
''' <summary>Class provides configuration and running parameters.</summary>
Public MustInherit Class DocObject
   Implements ICloneable, IDisposable

#Region "get\set"
  ''' <summary>
  ''' Replaced wholesale by AddPropertyExpansionInfo and CloneBase, so callers should not keep a
  ''' reference to the earlier instance.
  ''' </summary>
  Public Property ElementPropertyExpansion As New PropertyExpansion

  ''' <summary>Gets or sets the element Index (used for identifying the associated element, datasection, displayrow to datarow, displaycolumn to datacolumn and displayelement to dataelement).</summary>
  Public Property Index As Integer

  ''' <summary>Gets or sets a key value used for associating an doc object with another object.</summary>
  Public Property Key As String = String.Empty

  ''' <summary>Gets or sets the document object type.</summary>
  Public Property ObjectType() As Enumerations.ObjectTypeEnumeration

  ''' <summary>Gets or sets the element type (question, text, etc.).</summary>
  '''  <remarks> Only valid for element doc objects (all other types should ignore this property).</remarks>
  Public Property ElementType() As Enumerations.ElementTypeEnumeration
#End Region

#Region "methods"
  Public Overridable Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
  End Sub

  Public Sub AddPropertyExpansionInfo(propertyExpansion As PropertyExpansion)
    Me.ElementPropertyExpansion = propertyExpansion
  End Sub

  ''' <summary>
  ''' Base serialization writes only the property expansion state, under the "PropertyExpansion"
  ''' name. Overrides that do not call MyBase leave it out.
  ''' </summary>
  Public Overridable Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
    Me.ElementPropertyExpansion.WriteProperties(writer, "PropertyExpansion")
    Return writer
  End Function

  Public Overridable Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
    Me.ElementPropertyExpansion.WriteProperties(writer, "PropertyExpansion")
    Return writer
  End Function

  ''' <summary>
  ''' Base reading restores only the property expansion state. Overrides that do not call MyBase
  ''' skip it.
  ''' </summary>
  Public Overridable Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
    Me.ElementPropertyExpansion.ReadProperties(iterator)
  End Sub

  Public Overridable Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)
    Me.ElementPropertyExpansion.ReadProperties(iterator)
  End Sub

  Public MustOverride Function Clone() As Object Implements ICloneable.Clone

  ''' <summary>
  ''' Copies only the property expansion onto the given object and returns that same object. Every
  ''' other member stays as the caller set it.
  ''' </summary>
  Public Function CloneBase(clonedDocObject As DocObject) As Object
    clonedDocObject.ElementPropertyExpansion = DirectCast(Me.ElementPropertyExpansion.Clone, PropertyExpansion)
    Return clonedDocObject
  End Function
#End Region

#Region "IDisposable Support"
  Private disposedValue As Boolean ' To detect redundant calls

  'IDisposable
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' The flag makes repeated Dispose calls do nothing at this level.
    If Not Me.disposedValue Then
      If disposing Then
        Me._elementPropertyExpansion.Dispose()
      End If
    End If
    Me.disposedValue = True
  End Sub

#Region " IDisposable Support "
  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    ' Finalization is suppressed because Dispose(True) has already run the cleanup.
    GC.SuppressFinalize(Me)
  End Sub
#End Region
#End Region

End Class
End Namespace
