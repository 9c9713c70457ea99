' A property-grid control that shows the properties of one document object at a time, keeps that
' object's tree of expanded rows in step with the grid, and turns edits into events for the
' hosting form. When the shown object changes, LoadProperties first saves the outgoing object's
' expansion state with SavePropertyExpansion. It then lets the new object fill the grid through
' GetProperties and replays its saved state with ApplyPropertyExpansion, while
' _blockOnExpandedEvent stops OnPropertyExpanded from saving half-built state. OnPropertyChanged
' maps each changed property's tag to one of the Do... raise methods, and OnInPlaceCtrlVisible
' attaches one cut/copy/paste/undo context menu to the active editor's textbox. The menu, its
' items and the tracked textbox are Shared, so every instance of the grid uses the same menu, and
' Setup must run before the menu exists.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.EventArguments
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports System.ComponentModel

''' <summary>
''' A grid subclass that adds document-specific events, expansion persistence and a text context
''' menu on top of the base grid's behaviour.
''' </summary>
Public Class MyPropertyGridCollection
    Inherits PropertyGrid

    ''' <summary>
    ''' The textbox of the editor most recently shown by OnInPlaceCtrlVisible, in any instance of
    ''' the grid. The menu handlers act on it. It may still point at a textbox whose editor has
    ''' since been disposed, which the Opening handler checks for.
    ''' </summary>
    Private Shared WithEvents m_currentTextBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Created once, lazily, by the first Setup call. The items below are created when the type
    ''' loads and are added to this strip by BuildContextMenuStrip.
    ''' </summary>
    Friend Shared WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend Shared WithEvents UndoToolStripMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend Shared WithEvents ToolStripSeparator1 As New System.Windows.Forms.ToolStripSeparator
    Friend Shared WithEvents CutToolStripMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend Shared WithEvents CopyToolStripMenuItem As New System.Windows.Forms.ToolStripMenuItem
    Friend Shared WithEvents PasteToolStripMenuItem As New System.Windows.Forms.ToolStripMenuItem

#Region "Events"

    ''' <summary>
    ''' Each Do... method raises its event with fresh arguments. OnPropertyChanged calls them, and
    ''' outside callers may call them too.
    ''' </summary>
    Public Event OnDocumentRefresh As EventHandler(Of MyEventArgs)
    Public Sub DoDocumentRefresh()
        RaiseEvent OnDocumentRefresh(Me, New MyEventArgs)
    End Sub

    Public Event OnChangePage As EventHandler(Of ChangePageEventArgs)
    Public Sub DoChangePage(nextPage As Boolean)
        RaiseEvent OnChangePage(Me, New ChangePageEventArgs(nextPage))
    End Sub

    Public Event OnExerciseSetGenerate As EventHandler(Of MyEventArgs)
    Public Sub DoExerciseSetGenerate()
        RaiseEvent OnExerciseSetGenerate(Me, New MyEventArgs)
    End Sub

    Public Event OnExerciseSetUpdate As EventHandler(Of MyEventArgs)
    Public Sub DoExerciseSetUpdate()
        RaiseEvent OnExerciseSetUpdate(Me, New MyEventArgs)
    End Sub

    Public Event OnExerciseSetUpdateSecondary As EventHandler(Of MyEventArgs)
    Public Sub DoExerciseSetUpdateSecondary()
        RaiseEvent OnExerciseSetUpdateSecondary(Me, New MyEventArgs)
    End Sub

    ''' <summary>
    ''' Raised by OnPropertyButtonClicked with only the clicked property's Id, so handlers must use
    ''' CurrentObject to find the element being edited.
    ''' </summary>
    Public Event OnEdit As EventHandler(Of EditEventArgs)

    ''' <summary>
    ''' The object whose properties are shown. Its ElementPropertyExpansion receives the grid's
    ''' expansion tree when the grid switches away from it and after every user expand or collapse.
    ''' </summary>
    Private _currentObject As DocData.DocObject
    Public Property CurrentObject As DocData.DocObject
        Get
            Return _currentObject
        End Get
        Set(value As DocData.DocObject)
            _currentObject = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Applies fonts, colours, layout and icons, and builds the shared context menu. It must be
    ''' called before the first load, because ContextMenuStrip1 stays Nothing until then and
    ''' OnInPlaceCtrlVisible would attach Nothing.
    ''' </summary>
    Public Sub Setup()

        ' set font for all objects inc. controls in forms
        Dim myFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        ' Keeps the system message-box font family and style but fixes the size at 9.75 points.
        Dim newFont As Font = New Font(myFont.Name, 9.75F, myFont.Style)
        Me.Font = newFont

        MyBase.UseWaitCursor = False

        '  Initialize the property grid
        MyBase.Dock = System.Windows.Forms.DockStyle.Fill
        MyBase.PropertyVerticalMargin = 4

        ' control the colors
        MyBase.HighlightedTextColor = Color.White
        MyBase.GridBackColor = Color.White
        MyBase.BackColor = Color.White
        MyBase.GridForeColor = Color.FromArgb(255, 30, 30, 30)
        MyBase.GridColor = Color.FromArgb(255, 230, 230, 230)
        MyBase.SelectedBackColor = Color.LightSteelBlue
        MyBase.SelectedNotFocusedBackColor = Color.Gainsboro

        ' Both modes are set from raw integer values cast to the base grid's enumerations.
        MyBase.ValueNotValidBehaviorMode = CType(0, VisualHint.SmartPropertyGrid.PropertyGrid.ValueNotValidBehaviorModes)
        MyBase.ToolTipMode = CType(3, VisualHint.SmartPropertyGrid.PropertyGrid.ToolTipModes)

        MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None

        MyBase.ShowAdditionalIndentation = True

        MyBase.CommentsVisibility = True
        MyBase.CommentsHeight = 100 ' default is 50

        ' turn double buffering on
        Me.DoubleBuffered = True
        ' Image indexes follow the order of these Add calls, from 0 for the first editor icon to 7
        ' for the last graph icon, so reordering them changes which image any index refers to.
        MyBase.ImageList = New ImageList()
        MyBase.ImageList.ColorDepth = ColorDepth.Depth32Bit
        MyBase.ImageList.Images.Add(My.Resources.Editor4_16)
        MyBase.ImageList.Images.Add(My.Resources.Editor3_16)
        MyBase.ImageList.Images.Add(My.Resources.Editor1_16)

        MyBase.ImageList.Images.Add(My.Resources.graphprogressionarc)
        MyBase.ImageList.Images.Add(My.Resources.graphprogressionreversearc)
        MyBase.ImageList.Images.Add(My.Resources.graphprogressionascend)
        MyBase.ImageList.Images.Add(My.Resources.graphprogressiondescend)
        MyBase.ImageList.Images.Add(My.Resources.graphprogressionrandom)

        ' The check keeps a second grid instance from building a second strip and re-adding the
        ' shared items.
        If ContextMenuStrip1 Is Nothing Then
            ''  Create the menu.
            ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip
            BuildContextMenuStrip()
        End If
    End Sub

    ''' <summary>
    ''' True while a load rebuilds and re-expands rows, so OnPropertyExpanded does not overwrite the
    ''' stored tree with the transient state produced by Clear, GetProperties and
    ''' ApplyPropertyExpansion.
    ''' </summary>
    Private _blockOnExpandedEvent As Boolean
    ''' <summary>
    ''' Switches the grid to a new object in a fixed order: save the old object's expansion, replace
    ''' the rows, then reapply the new object's saved expansion. The save must come first because it
    ''' reads the rows that are still in the grid.
    ''' </summary>
    Public Sub LoadProperties(ByVal docObject As DocData.DocObject)
        _blockOnExpandedEvent = True

        ' A Nothing argument empties the grid. The flag is left True on this path, but
        ' OnPropertyExpanded would save nothing anyway because CurrentObject is Nothing.
        If docObject Is Nothing Then
            If Me.CurrentObject IsNot Nothing Then
                SavePropertyExpansion(Me.CurrentObject.ElementPropertyExpansion)
            End If
            Me.CurrentObject = Nothing
            MyBase.Clear()
            Me.Refresh()
            Return
        End If

        ' Both branches assign the new object. The save happens before the assignment because it
        ' writes into the outgoing object's ElementPropertyExpansion.
        If Me.CurrentObject IsNot Nothing Then
            SavePropertyExpansion(Me.CurrentObject.ElementPropertyExpansion)
            Me.CurrentObject = docObject
        Else
            Me.CurrentObject = docObject
        End If

        MyBase.BeginUpdate()
        ' An ObjectDisposedException from Clear is ignored and loading continues.
        Try
            MyBase.Clear()
        Catch ex As ObjectDisposedException

        End Try

        ' The object adds its own rows to this grid. A BadImageFormatException is ignored, so
        ' expansion is still applied to whatever rows were added before it.
        Try
            docObject.GetProperties(Me)

        Catch ex As System.BadImageFormatException

        End Try

        ' Must run after GetProperties, because it walks the rows that call created.
        Me.ApplyPropertyExpansion(docObject.ElementPropertyExpansion)

        MyBase.EndUpdate()
        _blockOnExpandedEvent = False
    End Sub

    ''' <summary>
    ''' Same element switch, expansion save and property reload as LoadProperties. The empty case
    ''' skips Refresh.
    ''' </summary>
    Public Sub LoadPropertiesPostUndoRedo(ByVal docObject As DocData.DocObject)

        ' Differs from LoadProperties in having no exception handlers around Clear and
        ' GetProperties.
        _blockOnExpandedEvent = True

        If docObject Is Nothing Then
            If Me.CurrentObject IsNot Nothing Then
                SavePropertyExpansion(Me.CurrentObject.ElementPropertyExpansion)
            End If
            Me.CurrentObject = Nothing
            MyBase.Clear()
            Return
        End If

        If Me.CurrentObject IsNot Nothing Then
            SavePropertyExpansion(Me.CurrentObject.ElementPropertyExpansion)
            Me.CurrentObject = docObject
        Else
            Me.CurrentObject = docObject
        End If

        MyBase.BeginUpdate()
        MyBase.Clear()
        docObject.GetProperties(Me)

        Me.ApplyPropertyExpansion(docObject.ElementPropertyExpansion)

        MyBase.EndUpdate()
        _blockOnExpandedEvent = False
    End Sub

    ''' <summary>
    ''' Pairs saved items with grid rows by position, not by name lookup. Item n is applied to the
    ''' nth sibling row, and ApplyPropertyExpansionItem expands only when the names agree. For
    ''' example, with saved [A expanded, B collapsed] and rows [A, C, B], row A is expanded, row C
    ''' is compared with B and left alone, and row B is never visited.
    ''' </summary>
    Public Sub ApplyPropertyExpansion(ByVal propertyExpansion As PropertyExpansion)
        Dim property_enumerator As PropertyEnumerator
        Dim propertyExpansionItem As PropertyExpansionItem

        '' get a property enumerator for our first item in the list
        property_enumerator = MyBase.FirstProperty.GetSiblingEnumerator()

        ' With no saved state, every row is collapsed and only the first top-level row is
        ' expanded.
        If propertyExpansion.Children.Count = 0 Then
            MyBase.ExpandAllProperties(False)
            MyBase.ExpandProperty(property_enumerator, True)
            Return
        End If

        '' check each property for matching expanded states in the settings file
        For Each propertyExpansionItem In propertyExpansion.Children
            Me.ApplyPropertyExpansionItem(propertyExpansionItem, property_enumerator)
            ' Once the enumerator reaches RightBound it is not advanced further, so any surplus
            ' saved items are all compared against that end position.
            If property_enumerator IsNot property_enumerator.RightBound Then
                property_enumerator.MoveNext()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Recursive. It applies the saved Expanded flag to the row only when its display name matches,
    ''' but it recurses into the row's children whether or not the names matched, pairing child
    ''' items with child rows by position as the top level does.
    ''' </summary>
    Public Sub ApplyPropertyExpansionItem(ByVal item As PropertyExpansionItem, ByVal enumerator As PropertyEnumerator)

        Try
            ' A NullReferenceException, for example from a row without a property, is ignored so
            ' the child pass below still runs.
            If enumerator.Property.DisplayName = item.DisplayName Then
                MyBase.ExpandProperty(enumerator, item.Expanded)
            End If
        Catch ex As NullReferenceException

        End Try

        If item.Children.Count > 0 Then
            Dim property_enumerator As PropertyEnumerator
            Dim propertyExpansionItem As PropertyExpansionItem
            Try
                '' grab first child
                property_enumerator = enumerator.Children

                '' check each of the children for matching names
                For Each propertyExpansionItem In item.Children
                    Me.ApplyPropertyExpansionItem(propertyExpansionItem, property_enumerator)

                    '' guard for end of list before incrementing
                    If property_enumerator IsNot property_enumerator.RightBound Then
                        property_enumerator.MoveNext()
                    End If

                Next
            Catch ex As NullReferenceException
                ' If we get null reference exceptions then properties have been renamed or removed
                ' so this will create problems when we try to set those expansions unless we 
                ' handle the exceptions. The exceptions are expected until the user updates their
                ' settings file.
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the given object's expansion tree from the grid's current rows and returns the same
    ''' instance. Every row is recorded, expanded or collapsed, in display order, which is the
    ''' positional order ApplyPropertyExpansion depends on. For example, rows A (expanded, children
    ''' A1, A2) and B (collapsed) are saved as A{A1, A2}, B.
    ''' </summary>
    Public Function SavePropertyExpansion(ByVal propertyExpansion As PropertyExpansion) As PropertyExpansion
        '' property enumerator for enumerating the properties
        Dim property_enumerator As PropertyEnumerator
        '' property expansion item for writing to the settings property expansion
        Dim propertyExpansionItem As PropertyExpansionItem

        '' get a property enumerator for our first item in the list
        property_enumerator = MyBase.FirstProperty.GetSiblingEnumerator()

        '' since we rebuilt the list, make sure we clean up any existing items
        propertyExpansion.Children.Clear()

        '' enumerate the property list, checking to see if the item is expanded
        '' and persisting the results in the settings object
        Do While property_enumerator IsNot property_enumerator.RightBound
            ' Top-level rows are handled here, and AddPropertyExpansion handles all deeper levels
            ' recursively.
            propertyExpansionItem = New PropertyExpansionItem
            propertyExpansionItem.Expanded = property_enumerator.Property.Expanded
            propertyExpansionItem.DisplayName = property_enumerator.Property.DisplayName
            Dim children As PropertyEnumerator
            children = property_enumerator.Children
            Do While children IsNot children.RightBound
                Me.AddPropertyExpansion(children, propertyExpansionItem)
                children.MoveNext()
            Loop
            propertyExpansion.Children.Add(propertyExpansionItem)
            property_enumerator.MoveNext()
        Loop

        Return propertyExpansion

    End Function

    ''' <summary>
    ''' Depth first: a row's whole subtree is added to its own item before that item is appended to
    ''' the parent. The parent's Children therefore keep the rows' display order.
    ''' </summary>
    Private Sub AddPropertyExpansion(ByVal enumerator As PropertyEnumerator, ByVal parent As PropertyExpansionItem)
        Dim propertyExpansionItem As PropertyExpansionItem = New PropertyExpansionItem()
        propertyExpansionItem.Expanded = enumerator.Property.Expanded
        propertyExpansionItem.DisplayName = enumerator.Property.DisplayName
        Dim children As PropertyEnumerator
        children = enumerator.Children
        Do While children IsNot children.RightBound
            Me.AddPropertyExpansion(children, propertyExpansionItem)
            children.MoveNext()
        Loop
        parent.Children.Add(propertyExpansionItem)
    End Sub

    ''' <summary>
    ''' Runs two independent checks on each change, an Id check that toggles related properties and
    ''' a tag dispatch that raises events, then calls the base so the grid's own PropertyChanged
    ''' handlers run after the custom events.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(ByVal e As VisualHint.SmartPropertyGrid.PropertyChangedEventArgs)
        ' here is where i enable/disable line margin/line number props and page number/page counter props based on the header/footer
        If e.PropertyEnum.Property.Id = 6 Then '  checks for header/footer visible property
            ' When this checkbox is checked, the four properties found by id below are disabled,
            ' and when it is unchecked they are enabled. Ids that the current object did not add
            ' come back as Nothing and are skipped.
            Dim bIsChecked As Boolean = e.PropertyEnum.Property.Value.GetValue
            Dim pEnumerator As PropertyEnumerator = Nothing

            pEnumerator = MyBase.FindProperty(8001) '     line margin id
            If pEnumerator IsNot Nothing Then
                If bIsChecked Then
                    MyBase.EnableProperty(pEnumerator, False)
                Else
                    MyBase.EnableProperty(pEnumerator, True)
                End If
            End If

            pEnumerator = MyBase.FindProperty(8002) ' line number id
            If pEnumerator IsNot Nothing Then
                If bIsChecked Then
                    MyBase.EnableProperty(pEnumerator, False)
                Else
                    MyBase.EnableProperty(pEnumerator, True)
                End If
            End If

            pEnumerator = MyBase.FindProperty(8003) '   page number id
            If pEnumerator IsNot Nothing Then
                If bIsChecked Then
                    MyBase.EnableProperty(pEnumerator, False)
                Else
                    MyBase.EnableProperty(pEnumerator, True)
                End If
            End If

            pEnumerator = MyBase.FindProperty(8004) '   page counter id
            If pEnumerator IsNot Nothing Then
                If bIsChecked Then
                    MyBase.EnableProperty(pEnumerator, False)
                Else
                    MyBase.EnableProperty(pEnumerator, True)
                End If
            End If

        End If

        ' Tags are compared by the enumeration member's name, so at most one branch matches. An
        ' untagged property always causes a document refresh, while a tag that matches none of the
        ' five names raises nothing.
        If Not e.PropertyEnum.Property.Tag Is Nothing Then
            If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ExerciseSetGenerate.ToString Then
                ' do exercise set generate
                DoExerciseSetGenerate()
            End If
            If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ExerciseSetUpdate.ToString Then
                ' do exercise set update
                DoExerciseSetUpdate()
            End If
            If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ExerciseSetUpdateSecondary.ToString Then
                ' do exercise set update secondary
                DoExerciseSetUpdateSecondary()
            End If

            If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.Refresh.ToString Then
                ' do regular document refresh
                DoDocumentRefresh()
            End If

            If e.PropertyEnum.Property.Tag.ToString = PropertyTagEnumeration.ChangePage.ToString Then
                ' change page
                Dim nextPage As Boolean = e.PropertyEnum.Property.Value.GetValue
                If nextPage = True Then
                    DoChangePage(True)
                Else
                    DoChangePage(False)
                End If
            End If
        Else
            DoDocumentRefresh()
        End If

        MyBase.OnPropertyChanged(e)
    End Sub

    ''' <summary>
    ''' Raises the edit event for the clicked property
    ''' </summary>
    ''' <param name="e">Event arguments</param>
    Protected Overrides Sub OnPropertyButtonClicked(ByVal e As VisualHint.SmartPropertyGrid.PropertyButtonClickedEventArgs)

        ' Raised before the base handler runs, so OnEdit listeners act before any handlers
        ' attached to the grid's own button event.
        RaiseEvent OnEdit(Me, New EditEventArgs(e.PropertyEnum.Property.Id))

        MyBase.OnPropertyButtonClicked(e)
    End Sub

    Protected Overrides Sub OnPropertySelected(ByVal e As VisualHint.SmartPropertyGrid.PropertySelectedEventArgs)
        MyBase.OnPropertySelected(e)
    End Sub

    ''' <summary>
    ''' Adjusts each in-place editor as it appears, chosen by property Id. Checkbox and radio
    ''' editors (ids 2, 6 and 3) get RealtimeChange so a single click commits the value. Editors
    ''' that carry a textbox (ids 1, 10 and 5) record it in the shared m_currentTextBox and attach
    ''' the shared menu to it. For Id 1, three editor types are checked in turn.
    ''' </summary>
    Protected Overrides Sub OnInPlaceCtrlVisible(ByVal e As VisualHint.SmartPropertyGrid.InPlaceCtrlVisibleEventArgs)
        If e.PropertyEnum.Property.Id = 2 Or e.PropertyEnum.Property.Id = 6 Then '   boolean property or header footer checkbox property
            If TypeOf e.InPlaceCtrl Is PropInPlaceCheckbox Then
                DirectCast(e.InPlaceCtrl, PropInPlaceCheckbox).RealtimeChange = True ' takes 1 click now
            End If
        ElseIf e.PropertyEnum.Property.Id = 3 Then '   enum property
            If TypeOf e.InPlaceCtrl Is PropInPlaceRadioButton Then
                DirectCast(e.InPlaceCtrl, PropInPlaceRadioButton).RealtimeChange = True
            End If
        ElseIf e.PropertyEnum.Property.Id = 1 Then ' text box property
            If TypeOf e.InPlaceCtrl Is PropInPlaceTextbox Then
                ' try to set the context menu on the owner control
                Dim obj As PropInPlaceTextbox = TryCast(e.InPlaceCtrl, PropInPlaceTextbox)
                If obj IsNot Nothing Then
                    If obj.TextBox IsNot Nothing Then
                        m_currentTextBox = obj.TextBox
                        m_currentTextBox.ContextMenuStrip = ContextMenuStrip1
                    End If
                End If
            End If

            If TypeOf e.InPlaceCtrl Is PropInPlaceUITypeEditor Then
                Dim obj As PropInPlaceUITypeEditor = TryCast(e.InPlaceCtrl, PropInPlaceUITypeEditor)
                If obj IsNot Nothing Then
                    If obj.TextBox IsNot Nothing Then
                        m_currentTextBox = obj.TextBox
                        m_currentTextBox.ContextMenuStrip = ContextMenuStrip1
                    End If
                End If
            End If

            If TypeOf e.InPlaceCtrl Is PropInPlaceList Then
                Dim obj As PropInPlaceList = TryCast(e.InPlaceCtrl, PropInPlaceList)
                If obj IsNot Nothing Then
                    If obj.TextBox IsNot Nothing Then
                        m_currentTextBox = obj.TextBox
                        m_currentTextBox.ContextMenuStrip = ContextMenuStrip1
                    End If
                End If
            End If
        ElseIf e.PropertyEnum.Property.Id = 10 Then ' button ie multiple lines property
            If TypeOf e.InPlaceCtrl Is PropInPlaceButton Then
                ' try to set the context menu on the owner control
                Dim obj As PropInPlaceButton = TryCast(e.InPlaceCtrl, PropInPlaceButton)
                If obj IsNot Nothing Then
                    If obj.TextBox IsNot Nothing Then
                        m_currentTextBox = obj.TextBox
                        m_currentTextBox.ContextMenuStrip = ContextMenuStrip1
                    End If
                End If
            End If
        ElseIf e.PropertyEnum.Property.Id = 5 Then '   up/down numerical property 
            If TypeOf e.InPlaceCtrl Is PropInPlaceUpDown Then
                ' try to set the context menu on the owner control
                Dim obj As PropInPlaceUpDown = TryCast(e.InPlaceCtrl, PropInPlaceUpDown)
                If obj IsNot Nothing Then
                    If obj.TextBox IsNot Nothing Then
                        ' This is the same textbox as obj.TextBox, reached by a second cast of the
                        ' same control.
                        m_currentTextBox = DirectCast(e.InPlaceCtrl, PropInPlaceUpDown).TextBox
                        m_currentTextBox.ContextMenuStrip = ContextMenuStrip1
                    End If
                End If
            End If
        End If

        MyBase.OnInPlaceCtrlVisible(e)
    End Sub

    ''' <summary>
    ''' Each expand or collapse by the user re-saves the whole tree to CurrentObject, so the stored
    ''' state always matches the latest view. Expansions made during loads are skipped through the
    ''' flag.
    ''' </summary>
    Protected Overrides Sub OnPropertyExpanded(ByVal e As VisualHint.SmartPropertyGrid.PropertyExpandedEventArgs)

        If Not _blockOnExpandedEvent Then
            If Me.CurrentObject IsNot Nothing Then
                SavePropertyExpansion(Me.CurrentObject.ElementPropertyExpansion)
            End If
        End If

        MyBase.OnPropertyExpanded(e)

    End Sub

    ''' <summary>
    ''' Replaces the base step with a fixed one chosen by Id: Id 4 steps by 1, Id 5 by 5, and any
    ''' other Id by 0. For example, Id 5 with value "20" and Up becomes "25". Text that does not
    ''' parse as an Integer is left unchanged.
    ''' </summary>
    Protected Overrides Sub OnPropertyUpDown(ByVal e As VisualHint.SmartPropertyGrid.PropertyUpDownEventArgs)
        Dim bUp As Integer
        Select Case e.PropertyEnum.Property.Id
            Case 4
                If e.ButtonPressed = VisualHint.SmartPropertyGrid.PropertyUpDownEventArgs.UpDownButtons.Up Then
                    bUp = 1
                Else
                    bUp = -1
                End If
            Case 5
                If e.ButtonPressed = VisualHint.SmartPropertyGrid.PropertyUpDownEventArgs.UpDownButtons.Up Then
                    bUp = 5
                Else
                    bUp = -5
                End If
        End Select


        Dim currentValue As Integer
        Dim newValue As Integer

        If Integer.TryParse(e.Value, currentValue) Then
            ' With a step of 0 the value is still rewritten in normal form, so "007" becomes "7".
            ' With default overflow checking, "2147483647" stepped up throws an OverflowException.
            newValue = currentValue + bUp
            e.Value = CStr(newValue)
        End If

        MyBase.OnPropertyUpDown(e)
    End Sub

    Private Sub MyPropertyGridCollection_PropertyExpanded(ByVal sender As Object, ByVal e As VisualHint.SmartPropertyGrid.PropertyExpandedEventArgs) Handles Me.PropertyExpanded
        Dim isExpanded As Boolean = e.Expanded
    End Sub

    ''' <summary>
    ''' Fills the shared strip with the shared items. Every item except the separator starts
    ''' disabled, and the Opening handler enables them to match the current textbox each time the
    ''' menu opens.
    ''' </summary>
    Private Shared Sub BuildContextMenuStrip()
        ' Building the context menu on the fly...
        ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {UndoToolStripMenuItem, ToolStripSeparator1, CutToolStripMenuItem, CopyToolStripMenuItem, PasteToolStripMenuItem})
        ContextMenuStrip1.Name = "ContextMenuStrip1"
        ContextMenuStrip1.Size = New System.Drawing.Size(145, 98)
        '
        'UndoToolStripMenuItem
        '
        UndoToolStripMenuItem.Enabled = False
        UndoToolStripMenuItem.Image = My.Resources.Undo16
        UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        UndoToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        UndoToolStripMenuItem.Text = "&Undo"
        '
        'ToolStripSeparator1
        '
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New System.Drawing.Size(141, 6)
        '
        'CutToolStripMenuItem
        '
        CutToolStripMenuItem.Enabled = False
        CutToolStripMenuItem.Image = My.Resources.Cut16
        CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        CutToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        CutToolStripMenuItem.Text = "Cu&t"
        '
        'CopyToolStripMenuItem
        '
        CopyToolStripMenuItem.Enabled = False
        CopyToolStripMenuItem.Image = My.Resources.Copy16
        CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        CopyToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        CopyToolStripMenuItem.Text = "&Copy"
        '
        'PasteToolStripMenuItem
        '
        PasteToolStripMenuItem.Enabled = False
        PasteToolStripMenuItem.Image = My.Resources.Paste16
        PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        PasteToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
        PasteToolStripMenuItem.Text = "&Paste"
    End Sub

    ''' <summary>
    ''' Recomputes each item's state from the tracked textbox just before the menu shows. Cut and
    ''' Copy need a non-empty selection, Paste needs text on the clipboard, and Undo needs CanUndo.
    ''' If there is no textbox, or it has been disposed, the items keep their previous states.
    ''' </summary>
    Private Shared Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' see if there is a current textbox
        If m_currentTextBox IsNot Nothing Then
            If m_currentTextBox.IsDisposed = False Then
                ' check the selection and clipboard and enable/disable the menu items
                If m_currentTextBox.SelectionLength = 0 Then
                    CutToolStripMenuItem.Enabled = False
                    CopyToolStripMenuItem.Enabled = False
                Else
                    CutToolStripMenuItem.Enabled = True
                    CopyToolStripMenuItem.Enabled = True
                End If
                If ClipboardWrapper.ContainsAnyText Then
                    PasteToolStripMenuItem.Enabled = True
                Else
                    PasteToolStripMenuItem.Enabled = False
                End If
                If m_currentTextBox.CanUndo Then
                    UndoToolStripMenuItem.Enabled = True
                Else
                    UndoToolStripMenuItem.Enabled = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' These handlers assume m_currentTextBox is set. The menu is only attached to a textbox in
    ''' OnInPlaceCtrlVisible, which sets that field in the same step.
    ''' </summary>
    Private Shared Sub UndoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click
        'Undo the text.
        If m_currentTextBox.CanUndo Then
            m_currentTextBox.Undo()
        End If
    End Sub

    Private Shared Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        'Cut the selection.
        m_currentTextBox.Cut()
    End Sub

    Private Shared Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        'Copy the selection.
        m_currentTextBox.Copy()
    End Sub
    ''' <summary>
    ''' The paste goes through PasteTextUnformatted rather than TextBox.Paste, so rich-text
    ''' formatting from the clipboard is dropped.
    ''' </summary>
    Private Shared Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        ' Paste the text to the property grid currently selected item
        PasteTextUnformatted()
    End Sub

    ''' <summary>
    ''' Replaces the textbox's selection with clipboard text, or inserts it at the caret when
    ''' nothing is selected. When the clipboard reports RTF, the text is taken from a hidden
    ''' RichTextBox loaded with that RTF, which yields only its plain characters.
    ''' </summary>
    Private Shared Sub PasteTextUnformatted()
        If Not m_currentTextBox Is Nothing Then
            If ClipboardWrapper.ContainsAnyText = True Then
                Dim pastedText As String = String.Empty
                Select Case ClipboardWrapper.ContainsRtf
                    Case True
                        '   if it has rtf
                        'Create a temporary, invisible rich text box 
                        Using temp As New System.Windows.Forms.RichTextBox
                            ' The Rtf setter throws ArgumentException for content it cannot parse,
                            ' and the catch then falls back to the clipboard's plain text. The
                            ' Using block disposes the temporary box on either path.
                            Try
                                'Add the rich text to the rich text box, this should strip away formatting 
                                temp.Rtf = ClipboardWrapper.GetRtf
                                'Retrieve the transformed text 
                                pastedText = temp.Text
                                'Paste into the current active textbox
                                m_currentTextBox.SelectedText = pastedText ' sets the text
                            Catch ex As ArgumentException
                                '   if there's an argument exception, text is not in rtf format, paste regular text
                                pastedText = ClipboardWrapper.GetAnyText
                                m_currentTextBox.SelectedText = pastedText
                            End Try
                        End Using
                    Case False
                        '   if it has only regular text
                        pastedText = ClipboardWrapper.GetAnyText
                        m_currentTextBox.SelectedText = pastedText
                End Select

            End If
        End If
    End Sub

End Class
