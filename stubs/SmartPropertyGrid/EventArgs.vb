' Stand-in for the VisualHint SmartPropertyGrid library: the arguments of the grid's events.
Namespace VisualHint.SmartPropertyGrid

    ''' <summary>Base of the grid's event arguments: the row the event is about.</summary>
    Public Class PropertyEventArgs
        Inherits System.EventArgs

        Private ReadOnly _propertyEnum As PropertyEnumerator

        Public Sub New(ByVal propertyEnum As PropertyEnumerator)
            _propertyEnum = propertyEnum
        End Sub

        Public ReadOnly Property PropertyEnum As PropertyEnumerator
            Get
                Return _propertyEnum
            End Get
        End Property
    End Class

    ''' <summary>A value was changed in the grid and written to its object.</summary>
    Public Class PropertyChangedEventArgs
        Inherits PropertyEventArgs

        Public Sub New(ByVal propertyEnum As PropertyEnumerator)
            MyBase.New(propertyEnum)
        End Sub
    End Class

    ''' <summary>The button of a row was clicked.</summary>
    Public Class PropertyButtonClickedEventArgs
        Inherits PropertyEventArgs

        Public Sub New(ByVal propertyEnum As PropertyEnumerator)
            MyBase.New(propertyEnum)
        End Sub
    End Class

    ''' <summary>A row was selected.</summary>
    Public Class PropertySelectedEventArgs
        Inherits PropertyEventArgs

        Public Sub New(ByVal propertyEnum As PropertyEnumerator)
            MyBase.New(propertyEnum)
        End Sub
    End Class

    ''' <summary>A row was expanded or collapsed.</summary>
    Public Class PropertyExpandedEventArgs
        Inherits PropertyEventArgs

        Private ReadOnly _expanded As Boolean

        Public Sub New(ByVal propertyEnum As PropertyEnumerator, ByVal expanded As Boolean)
            MyBase.New(propertyEnum)
            _expanded = expanded
        End Sub

        Public ReadOnly Property Expanded As Boolean
            Get
                Return _expanded
            End Get
        End Property
    End Class

    ''' <summary>
    ''' An up/down button of an "editupdown" row was pressed. A handler sets Value to the new text,
    ''' which the grid then writes to the property.
    ''' </summary>
    Public Class PropertyUpDownEventArgs
        Inherits PropertyEventArgs

        Public Enum UpDownButtons
            Up
            Down
        End Enum

        Private ReadOnly _buttonPressed As UpDownButtons

        Public Sub New(ByVal propertyEnum As PropertyEnumerator, ByVal buttonPressed As UpDownButtons, ByVal value As String)
            MyBase.New(propertyEnum)
            _buttonPressed = buttonPressed
            Me.Value = value
        End Sub

        Public ReadOnly Property ButtonPressed As UpDownButtons
            Get
                Return _buttonPressed
            End Get
        End Property

        Public Property Value As String
    End Class

    ''' <summary>The in-place control of a row was shown.</summary>
    Public Class InPlaceCtrlVisibleEventArgs
        Inherits PropertyEventArgs

        Private ReadOnly _inPlaceCtrl As Control

        Public Sub New(ByVal propertyEnum As PropertyEnumerator, ByVal inPlaceCtrl As Control)
            MyBase.New(propertyEnum)
            _inPlaceCtrl = inPlaceCtrl
        End Sub

        Public ReadOnly Property InPlaceCtrl As Control
            Get
                Return _inPlaceCtrl
            End Get
        End Property
    End Class

End Namespace
