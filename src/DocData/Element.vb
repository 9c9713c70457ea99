Namespace DocData
''' <summary>Abstract base class for all activity and text elements.</summary>
Public MustInherit Class Element
  Inherits DocObject

#Region "constructors"
  ''' <summary>
  ''' Marks every element as an element doc object. ElementType is left for subclasses to set.
  ''' </summary>
  Protected Sub New()
    Me.ObjectType = Enumerations.ObjectTypeEnumeration.Element
  End Sub
#End Region

#Region "properties"
  ''' <summary>Gets or sets the element column index (used for assigning elements to specific columns when two columns of items are used).</summary>
  <System.ComponentModel.Browsable(True)>
  Public Property AssignedColumnIndex As Integer

  ''' <summary>Gets or sets a value which determines whether the <c>Document</c> status bar messages are displayed in certain instances.</summary>
  Public Property BlockMessages As Boolean

  ''' <summary>Gets a collection of item objects.</summary>
  Public ReadOnly Property Items As New Items.ItemCollection

  ''' <summary>Gets or sets the element name.</summary>
  Public Property Name As String = String.Empty

  ''' <summary>Gets or sets the element type name (<c>SubjectLineElement, QuestionElement, ...</c>).</summary>
  Public Property ElementName As String = String.Empty

  Public Property ElementSubtype As String = String.Empty

  ''' <summary>Gets or sets the element height.</summary>
  Public Property Height As Integer

  ''' <summary>Gets or sets the element left position.</summary>
  Public Property Left As Integer

  ''' <summary>Gets or sets the element top position.</summary>
  Public Property Top As Integer

  ''' <summary>Gets or sets the element page start.</summary>
  Public Property PageStart As Integer

  ''' <summary>Gets or sets the element SectionIndex (used for associating elements in data and display collections).</summary>
  Public Property SectionIndex As Integer

  Public Property IsDesignGroup As Boolean

  Public Property IsTemplate As Boolean

  ''' <summary>Gets or sets a value indicating whether this element is to be displayed as an activity.</summary>
  Public Property IsActiveActivity As Boolean
#End Region

#Region "methods"
  ''' <summary>Adds an element to the column for viewing.</summary>
  ''' <param name="column">Column to which to add the element.</param>
  Public MustOverride Sub AddToDisplayColumn(ByVal column As DisplayColumn)

  ''' <summary>Refreshes the element based on the current property values.</summary>
  Public MustOverride Sub Refresh()

  Public MustOverride Sub ExerciseSetGenerate()

  Public MustOverride Sub ExerciseSetUpdate()

  Public MustOverride Sub SetupAfterOpen(ByVal width As Integer)

  Public Overridable Sub ShowAnswerBank()

  End Sub

  ''' <summary>
  ''' One EditItem overload is keyed by a property-grid button id and the other by an item. Each
  ''' subclass decides which ids or items it handles.
  ''' </summary>
  Public MustOverride Function EditItem(ByVal propertyId As Enumerations.PropertyIdEnumeration) As Boolean

  Public MustOverride Function EditItem(ByVal item As Items.Item) As Boolean

  ''' <summary>
  ''' The default edit hooks report that nothing was edited. Subclasses override only the ones they
  ''' support.
  ''' </summary>
  Public Overridable Function EditElement1() As Boolean
    Return False
  End Function

  Public Overridable Function EditElement2() As Boolean
    Return False
  End Function

  Public Overridable Function EditElement3() As Boolean
    Return False
  End Function

  Public MustOverride Sub ApplyFontChange(ByVal applyChangeTo As Enumerations.FontChangeEnumeration, ByVal newFont As Drawing.Font)

  Public MustOverride Sub ApplyColorChange(ByVal applyChangeTo As Enumerations.ColorChangeEnumeration, ByVal newColor As Drawing.Color)

  ''' <summary>
  ''' Elements without a key colour inherit this no-op.
  ''' </summary>
  Public Overridable Sub ApplyKeyColorChange(ByVal newColor As Drawing.Color)
    'does nothing
  End Sub

  Public Overridable Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
    'do nothing procedure
  End Sub

  Public Overridable Function AcquireElementOptions() As UserControl
    Return Nothing
  End Function

  ''' <summary>
  ''' A Nothing clone is rejected before any field is touched. The items collection is cloned first,
  ''' so the clone gets its own collection rather than the original's. CloneBase then copies the
  ''' property expansion.
  ''' </summary>
  Public Overloads Function Clone(clonedElement As Element) As Element
    If clonedElement Is Nothing Then
      Throw New ArgumentNullException(NameOf(clonedElement))
    End If
    ' Writes the backing field because Items is read-only.
    clonedElement._items = CType(Me.Items.Clone, Items.ItemCollection)
    clonedElement = CType(Me.CloneBase(clonedElement), Element)
    Return clonedElement
  End Function
#End Region

#Region "IDisposable Support"

  Private disposedValue As Boolean ' To detect redundant calls

  'IDisposable
  Protected Overrides Sub Dispose(disposing As Boolean)
    ' Items are disposed before the base Dispose. The base call runs in Finally even if this
    ' cleanup throws.
    Try
      If Not Me.disposedValue Then
        If disposing Then
          Me._items.Dispose()
        End If
      End If
      Me.disposedValue = True
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

#End Region

End Class
End Namespace
