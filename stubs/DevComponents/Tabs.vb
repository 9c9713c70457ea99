' Stand-in for the DevComponents DotNetBar tab control, which no package registry serves. Only the
' members that the program calls, written from its callers.
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

  ''' <summary>
  ''' A tab control whose pages are SuperTabControlPanels, shown in the order of Tabs and titled by
  ''' their SuperTabItems.
  ''' </summary>
  Public Class SuperTabControl
    Inherits TabControl
    Implements ISupportInitialize

    Private _selectedTabIndex As Integer

    Public Sub New()
      Me.Tabs = New SubItemsCollection(Me)
      Me.Multiline = True
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property ControlBox As New SuperTabControlBox
    Public Property FixedTabSize As Size
    Public Property ReorderTabsEnabled As Boolean
    ''' <summary>Stored; the tabs stay above the pages.</summary>
    Public Property TabAlignment As eTabStripAlignment
    Public Property TabHorizontalSpacing As Integer
    Public Property TabStyle As eSuperTabStyle
    Public Property TabVerticalSpacing As Integer
    Public ReadOnly Property Tabs As SubItemsCollection

    Public Property SelectedTabIndex As Integer
      Get
        Return If(Me.TabPages.Count > 0, Me.SelectedIndex, _selectedTabIndex)
      End Get
      Set(value As Integer)
        _selectedTabIndex = value
        If value < Me.TabPages.Count Then Me.SelectedIndex = value
      End Set
    End Property

    ''' <summary>The tab of the selected page, or Nothing.</summary>
    Public Shadows ReadOnly Property SelectedTab As SuperTabItem
      Get
        Dim page As SuperTabControlPanel = TryCast(MyBase.SelectedTab, SuperTabControlPanel)
        Return If(page Is Nothing, Nothing, page.TabItem)
      End Get
    End Property

    ''' <summary>Shows the pages of the items in Tabs, in that order (a page with no tab is not shown), then
    ''' selects SelectedTabIndex.</summary>
    Private Sub ArrangePages()
      Dim pages As New List(Of TabPage)
      For Each item As BaseItem In Tabs
        Dim tab As SuperTabItem = TryCast(item, SuperTabItem)
        If tab IsNot Nothing AndAlso TypeOf tab.AttachedControl Is TabPage Then pages.Add(DirectCast(tab.AttachedControl, TabPage))
      Next
      Me.TabPages.Clear()
      Me.TabPages.AddRange(pages.ToArray())
      If _selectedTabIndex < Me.TabPages.Count Then Me.SelectedIndex = _selectedTabIndex
    End Sub

    ''' <summary>Mono's TabControl keeps the selected index when the selected page, not the last one, is
    ''' removed: the page that moves into its place stays hidden and no SelectedIndexChanged comes. That
    ''' page is selected again here, as a page selected anew.</summary>
    Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
      MyBase.OnControlRemoved(e)
      Dim index As Integer = Me.SelectedIndex
      If e.Control.Visible AndAlso index < Me.TabPages.Count Then
        Me.SelectedIndex = -1
        Me.SelectedIndex = index
      End If
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
      ArrangePages()
    End Sub

  End Class

  ''' <summary>The close and menu boxes of a tab strip; stored only.</summary>
  Public Class SuperTabControlBox
    Inherits BaseItem

    Public ReadOnly Property CloseBox As New BaseItem
    Public ReadOnly Property MenuBox As New BaseItem
  End Class

  ''' <summary>A page of a SuperTabControl.</summary>
  Public Class SuperTabControlPanel
    Inherits TabPage

    Private _tabItem As SuperTabItem

    Public Property TabItem As SuperTabItem
      Get
        Return _tabItem
      End Get
      Set(value As SuperTabItem)
        _tabItem = value
        If value IsNot Nothing Then Me.Text = value.Text
      End Set
    End Property

  End Class

  ''' <summary>A tab; its Text titles its attached page.</summary>
  Public Class SuperTabItem
    Inherits BaseItem

    Private _attachedControl As Control

    Public Property GlobalItem As Boolean

    Public Property AttachedControl As Control
      Get
        Return _attachedControl
      End Get
      Set(value As Control)
        _attachedControl = value
        If value IsNot Nothing Then value.Text = Me.Text
        Dim panel As SuperTabControlPanel = TryCast(value, SuperTabControlPanel)
        If panel IsNot Nothing AndAlso panel.TabItem Is Nothing Then panel.TabItem = Me
      End Set
    End Property

    Public Overrides Property Text As String
      Get
        Return MyBase.Text
      End Get
      Set(value As String)
        MyBase.Text = value
        If _attachedControl IsNot Nothing Then _attachedControl.Text = value
      End Set
    End Property

  End Class

End Namespace
