Imports System.Drawing.Printing

' The files name this namespace ZallaLor.MathResourceStudio6.EventArgs. A namespace of that name
' would hide System.EventArgs from every file of the root namespace that writes "e As EventArgs",
' so it stands here under EventArguments and those four callers import it by this name.
Namespace EventArguments

    ''' <summary>
    ''' Carries no data: the event alone tells the host what to do (refresh, generate, update).
    ''' </summary>
    Public Class MyEventArgs
        Inherits System.EventArgs
    End Class

    ''' <summary>
    ''' A property button was clicked; PropertyId is the Id of the clicked grid property.
    ''' </summary>
    Public Class EditEventArgs
        Inherits System.EventArgs

        Public Sub New(ByVal propertyId As Integer)
            Me.PropertyId = propertyId
        End Sub

        Public ReadOnly Property PropertyId As Integer
    End Class

    ''' <summary>
    ''' A property button was clicked; carries the property's Id and its name, since several
    ''' properties can share one Id.
    ''' </summary>
    Public Class EditEventArgsExtended
        Inherits System.EventArgs

        Public Sub New(ByVal propertyId As Enumerations.PropertyIdEnumeration, ByVal propertyName As String)
            Me.PropertyId = propertyId
            Me.PropertyName = propertyName
        End Sub

        Public ReadOnly Property PropertyId As Enumerations.PropertyIdEnumeration
        Public ReadOnly Property PropertyName As String
    End Class

    ''' <summary>
    ''' Asks the host to show another page: NextPage True for the next, False for the previous.
    ''' </summary>
    Public Class ChangePageEventArgs
        Inherits System.EventArgs

        Public Sub New(ByVal nextPage As Boolean)
            Me.NextPage = nextPage
        End Sub

        Public ReadOnly Property NextPage As Boolean
    End Class

    ''' <summary>
    ''' The printer was changed in the print dialog; PrinterSettings are the new printer's.
    ''' </summary>
    Public Class PrinterChangeEventArgs
        Inherits System.EventArgs

        Public Sub New(ByVal printerSettings As PrinterSettings)
            Me.PrinterSettings = printerSettings
        End Sub

        Public ReadOnly Property PrinterSettings As PrinterSettings
    End Class

End Namespace
