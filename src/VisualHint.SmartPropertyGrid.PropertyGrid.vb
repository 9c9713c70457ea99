''' <summary>
''' Property grid used for header and footer settings that turns grid activity into two events. Any
''' property change raises OnRefresh, and a property button click raises OnEdit with the property's
''' id and name. Spin buttons on property ids 4 and 5 change integer values by 1 or 5. The
''' constructor fixes the grid's look and behaviour.
''' </summary>
Public Class HeaderFooterPropertyGridCollection
    Inherits VisualHint.SmartPropertyGrid.PropertyGrid

#Region "EventArgs"
    Public Event OnEdit As EventHandler(Of EventArguments.EditEventArgsExtended)
    Public Event OnRefresh As EventHandler(Of EventArguments.MyEventArgs)

    Public Sub DoRefresh()
        RaiseEvent OnRefresh(Me, New EventArguments.MyEventArgs)
    End Sub

#End Region

#Region "Properties"
#End Region

#Region "Methods"
    Protected Overrides Sub OnPropertyChanged(ByVal e As VisualHint.SmartPropertyGrid.PropertyChangedEventArgs)
        If e Is Nothing Then Throw New ArgumentNullException("e", "e cannot be nothing")
        ' OnRefresh is raised before the base handler runs, so listeners react before base
        ' processing continues.
        DoRefresh()
        MyBase.OnPropertyChanged(e)
    End Sub


#End Region

#Region "Load and Clear Properties"
    Friend Sub LoadHeaderProperties(ByVal properties As HeaderProperties)
        ' The properties object fills this grid itself; the grid only passes itself in.
        properties.GetProperties(Me)
    End Sub

    Friend Sub LoadFooterProperties(ByVal properties As FooterProperties)
        properties.GetProperties(Me)
    End Sub
#End Region

#Region "Panels"

    Protected Overrides Sub OnPropertyButtonClicked(ByVal e As VisualHint.SmartPropertyGrid.PropertyButtonClickedEventArgs)
        If e Is Nothing Then Throw New ArgumentNullException("e", "e cannot be nothing")

        Dim id As Integer = e.PropertyEnum.Property.Id

        ' The grid's numeric property id is cast to PropertyIdEnumeration so listeners can switch
        ' on it.
        RaiseEvent OnEdit(Me, New EventArguments.EditEventArgsExtended(CType(id, Enumerations.PropertyIdEnumeration), e.PropertyEnum.Property.Name))
        MyBase.OnPropertyButtonClicked(e)
    End Sub

#End Region

#Region "UpDowns"
    Protected Overrides Sub OnPropertyUpDown(ByVal e As VisualHint.SmartPropertyGrid.PropertyUpDownEventArgs)
        If e Is Nothing Then Throw New ArgumentNullException("e", "e cannot be nothing")

        Dim change As Integer
        Dim id As Integer = e.PropertyEnum.Property.Id

        ' Only ids 4 and 5 set a step; for other ids change stays 0, so the value is reparsed and
        ' written back unchanged.
        Select Case id
            Case 4
                ' ButtonPressed 0 increases and any other button decreases: value "10" on id 5
                ' with button 0 becomes "15".
                If e.ButtonPressed = 0 Then
                    change = 1
                Else
                    change = -1
                End If

            Case 5
                If e.ButtonPressed = 0 Then
                    change = 5
                Else
                    change = -5
                End If
        End Select

        Dim u As Integer
        ' Text that is not an integer is left untouched and passed on to the base handler as is.
        If Integer.TryParse(e.Value, u) Then
            Dim myCurValue As Integer = u + change
            e.Value = CStr(myCurValue)
        End If

        MyBase.OnPropertyUpDown(e)
    End Sub
#End Region

#Region "Constructor"
    Public Sub New()
        UseWaitCursor = False

        Me.Dock = DockStyle.Fill
        PropertyVerticalMargin = 4

        Font = FontUtilities.GetSafeFont("Segoe UI", 9.75!, FontStyle.Regular)
        HighlightedTextColor = Color.White
        GridBackColor = Color.White                         'set background color of the property names grid
        BackColor = Color.White                             'set the background color of the property values grid
        GridForeColor = Color.FromArgb(255, 60, 60, 60)     'set textcolor
        GridColor = Color.WhiteSmoke
        SelectedBackColor = Color.LightSteelBlue
        SelectedNotFocusedBackColor = Color.Gainsboro
        ' An invalid value keeps the focus on its field instead of letting the user move on.
        ValueNotValidBehaviorMode = VisualHint.SmartPropertyGrid.PropertyGrid.ValueNotValidBehaviorModes.StayOnField
        ToolTipMode = VisualHint.SmartPropertyGrid.PropertyGrid.ToolTipModes.TooltipForBoth
        BorderStyle = BorderStyle.None
        ShowAdditionalIndentation = True
        CommentsVisibility = True
        CommentsHeight = 100
    End Sub

#End Region
End Class
