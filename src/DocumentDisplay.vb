''' <summary>
''' Top-level container for a laid-out document: an ordered collection of DisplaySections, each
''' owning its DisplayColumns. Disposing it calls Dispose on the section collection, guarded by a
''' flag so repeated calls reach it only once.
''' </summary>
Public Class DocumentDisplay : Implements IDisposable

#Region " Properties "
    Private _sections As New MyCollections.TCollection(Of DisplaySection)
    Public ReadOnly Property Sections() As MyCollections.TCollection(Of DisplaySection)
        Get
            Return _sections
        End Get
    End Property
#End Region

#Region " Dispose "
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _sections.Dispose()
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
