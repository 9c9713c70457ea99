''' <summary>
''' Layout element for one data element on a page, built from DisplayRow rows. Disposing it disposes
''' Rows.
''' </summary>
Public Class DisplayElement
    Implements IDisposable

#Region "Member Variables"
#End Region

#Region "Member Properties"
    Public Property DataSectionIndex As Integer
    Public Property DataElementIndex As Integer
    Public ReadOnly Property Rows As New MyCollections.TCollection(Of DisplayRow)

    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Padding As New Properties.Common.PaddingProperties
    Public Property BackgroundColor As Color = Color.White
    Public Property Border As New Properties.Common.BorderProperties
    Public Property AnswerBankBackgroundColor As Color = Color.White
    ''' <summary>
    ''' AnswerBankBorder and AnswerBankPadding have no initializer, so they are Nothing until
    ''' assigned, unlike Border and Padding.
    ''' </summary>
    Public Property AnswerBankBorder As Properties.Common.BorderProperties2
    Public Property AnswerBankPadding As Properties.Common.PaddingProperties2

    Public Property ForceToNextPage As Boolean

    Public Property IsActiveActivity As Boolean = True
#End Region

#Region "Constructors"
#End Region

#Region "Methods"
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.Rows.Dispose()
            End If
        End If
        ' This is set even when disposing is False, so a later Dispose(True) will not dispose
        ' Rows.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region


End Class
