Namespace DocData
''' <summary>Provides a base class for background and border design-elements.</summary>
Public MustInherit Class DesignElement
   Inherits Element

#Region "constructors"
  ''' <summary>
  ''' Every design element is tagged as a design element and counted as an active activity. Subclass
  ''' constructors can change these values afterwards.
  ''' </summary>
  Protected Sub New()
    ElementType = Enumerations.ElementTypeEnumeration.DesignElement
    IsActiveActivity = True
  End Sub
#End Region

#Region "properties"
  ''' <summary>Gets or sets the element padding information.</summary>
  Public Property Padding As New Properties.Common.PaddingProperties

  ''' <summary>Gets or sets the element border information.</summary>
  Public Property Border As New Properties.Common.BorderProperties
#End Region

#Region "methods"
  ''' <summary>
  ''' Design elements carry no exercise set, so these hooks are sealed as no-ops and subclasses
  ''' cannot override them.
  ''' </summary>
  Public NotOverridable Overrides Sub ExerciseSetGenerate()
    'do nothing procedure
  End Sub

  Public NotOverridable Overrides Sub ExerciseSetUpdate()
    'do nothing procedure
  End Sub

  Public NotOverridable Overrides Sub Refresh()
    'do nothing procedure
  End Sub

  Public Overrides Function EditItem(item As Items.Item) As Boolean
    Return False
  End Function

  Public NotOverridable Overrides Sub SetupAfterOpen(ByVal width As Integer)
    'do nothing procedure
  End Sub

  ''' <summary>
  ''' Goes through Element.Clone, which throws ArgumentNullException when the passed clone is
  ''' Nothing.
  ''' </summary>
  Public Overloads Function Clone(clonedDesignElement As Element) As DesignElement
    clonedDesignElement = DirectCast(MyBase.Clone(clonedDesignElement), DesignElement)
    Return DirectCast(clonedDesignElement, DesignElement)
  End Function

#End Region

#Region "IDisposable Support"

  Private disposedValue As Boolean ' To detect redundant calls

  'IDisposable
  Protected Overrides Sub Dispose(disposing As Boolean)
    ' The base Dispose runs in Finally, so it is reached even if the cleanup here throws.
    Try
      If Not Me.disposedValue Then
        If disposing Then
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
