' Stand-in for the DevComponents DotNetBar docking (manager, dock sites, bars and their dock
' containers), which no package registry serves. Only the members that the program calls, written
' from its callers.
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

  ''' <summary>Holds the dock sites, shortcuts and style that a form or user control sets.</summary>
  Public Class DotNetBarManager
    Inherits Component

    Public Sub New()
    End Sub

    Public Sub New(container As IContainer)
      container.Add(Me)
    End Sub

    Public ReadOnly Property AutoDispatchShortcuts As New List(Of eShortcut)
    Public Property BottomDockSite As DockSite
    Public Property EnableFullSizeDock As Boolean
    Public Property LeftDockSite As DockSite
    ''' <summary>Stored only; no licence is checked.</summary>
    Public Property LicenseKey As String
    Public Property MinimumClientSize As Size
    Public Property ParentForm As Form
    Public Property ParentUserControl As UserControl
    Public Property RightDockSite As DockSite
    Public Property Style As eDotNetBarStyle
    Public Property ToolbarBottomDockSite As DockSite
    Public Property ToolbarLeftDockSite As DockSite
    Public Property ToolbarRightDockSite As DockSite
    Public Property ToolbarTopDockSite As DockSite
    Public Property TopDockSite As DockSite
  End Class

  ''' <summary>The layout of the bars in a dock site; stored only.</summary>
  Public Class DocumentBaseContainer
  End Class

  ''' <summary>One bar of a dock site's layout, with its size.</summary>
  Public Class DocumentBarContainer
    Inherits DocumentBaseContainer

    Public Sub New(bar As Bar, width As Integer, height As Integer)
      Me.Bar = bar
      Me.Size = New Size(width, height)
    End Sub

    Public ReadOnly Property Bar As Bar
    Public ReadOnly Property Size As Size
  End Class

  ''' <summary>The bars of a dock site and how they are laid out.</summary>
  Public Class DocumentDockContainer
    Inherits DocumentBaseContainer

    Public Sub New()
    End Sub

    Public Sub New(documents As DocumentBaseContainer(), orientation As eOrientation)
      Me.Documents.AddRange(documents)
      Me.Orientation = orientation
    End Sub

    Public ReadOnly Property Documents As New List(Of DocumentBaseContainer)
    Public Property Orientation As eOrientation
  End Class

  ''' <summary>
  ''' A side of a form or user control where bars dock. Its bar fills it; at a left or right site,
  ''' the inner edge can be dragged to change the width.
  ''' </summary>
  Public Class DockSite
    Inherits Panel

    Private Const SplitterWidth As Integer = 3
    Private _dragStart As Integer = -1
    Private _widthAtDragStart As Integer

    Public Property DocumentDockContainer As DocumentDockContainer

    Protected Overrides Sub OnDockChanged(e As EventArgs)
      MyBase.OnDockChanged(e)
      Select Case Me.Dock
        Case DockStyle.Right
          Me.Padding = New Padding(SplitterWidth, 0, 0, 0)
        Case DockStyle.Left
          Me.Padding = New Padding(0, 0, SplitterWidth, 0)
      End Select
    End Sub

    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
      MyBase.OnControlAdded(e)
      e.Control.Dock = DockStyle.Fill
    End Sub

    Private Function OnSplitter(x As Integer) As Boolean
      Return (Me.Dock = DockStyle.Right AndAlso x < SplitterWidth) OrElse (Me.Dock = DockStyle.Left AndAlso x >= Me.Width - SplitterWidth)
    End Function

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
      MyBase.OnMouseDown(e)
      If e.Button = MouseButtons.Left AndAlso OnSplitter(e.X) Then
        _dragStart = Control.MousePosition.X
        _widthAtDragStart = Me.Width
        Me.Capture = True
      End If
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
      MyBase.OnMouseMove(e)
      If _dragStart >= 0 Then
        Dim moved As Integer = Control.MousePosition.X - _dragStart
        Me.Width = Math.Max(SplitterWidth * 10, If(Me.Dock = DockStyle.Right, _widthAtDragStart - moved, _widthAtDragStart + moved))
      End If
      Me.Cursor = If(_dragStart >= 0 OrElse OnSplitter(e.X), Cursors.VSplit, Cursors.Default)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
      MyBase.OnMouseUp(e)
      _dragStart = -1
      Me.Capture = False
    End Sub

  End Class

  ''' <summary>
  ''' A bar with a caption (its Text) above the control of its dock container item, which fills the
  ''' rest of the bar.
  ''' </summary>
  Public Class Bar
    Inherits Panel
    Implements ISupportInitialize

    Private _captionForeColor As Color = SystemColors.ControlText

    Public Sub New()
      Me.Items = New SubItemsCollection(Me)
      Me.ResizeRedraw = True
    End Sub

    Public Property AutoCreateCaptionMenu As Boolean
    Public Property AutoHide As Boolean
    Public Property AutoHideVisible As Boolean
    Public Property AutoSyncBarCaption As Boolean
    Public Property CanCustomize As Boolean
    Public Property CanDockBottom As Boolean
    Public Property CanDockLeft As Boolean
    Public Property CanDockRight As Boolean
    Public Property CanDockTab As Boolean
    Public Property CanDockTop As Boolean
    Public Property CanReorderTabs As Boolean
    Public Property CanUndock As Boolean
    Public Property GrabHandleStyle As eGrabHandleStyle
    Public Property IsMaximized As Boolean
    Public ReadOnly Property Items As SubItemsCollection
    Public Property LayoutType As eLayoutType
    Public Property Stretch As Boolean
    Public Property Style As eDotNetBarStyle

    Public Property CaptionForeColor As Color
      Get
        Return _captionForeColor
      End Get
      Set(value As Color)
        _captionForeColor = value
        Me.Invalidate()
      End Set
    End Property

    Private ReadOnly Property CaptionHeight As Integer
      Get
        Return Me.Font.Height + 6
      End Get
    End Property

    Protected Overrides Sub OnFontChanged(e As EventArgs)
      MyBase.OnFontChanged(e)
      Me.Padding = New Padding(0, CaptionHeight, 0, 0)
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
      MyBase.OnHandleCreated(e)
      Me.Padding = New Padding(0, CaptionHeight, 0, 0)
    End Sub

    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
      MyBase.OnControlAdded(e)
      e.Control.Dock = DockStyle.Fill
    End Sub

    Protected Overrides Sub OnTextChanged(e As EventArgs)
      MyBase.OnTextChanged(e)
      Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      MyBase.OnPaint(e)
      Dim caption As New Rectangle(0, 0, Me.Width, CaptionHeight)
      TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, caption, _captionForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

  End Class

  ''' <summary>A panel docked in a bar through a DockContainerItem.</summary>
  Public Class PanelDockContainer
    Inherits PanelEx
  End Class

  ''' <summary>
  ''' The item of a bar that holds a docked control. Width is the width of the dock site that holds
  ''' the bar.
  ''' </summary>
  Public Class DockContainerItem
    Inherits BaseItem

    Private _width As Integer

    Public Property Control As Control

    Private ReadOnly Property Site As DockSite
      Get
        If Control Is Nothing OrElse Control.Parent Is Nothing Then Return Nothing
        Return TryCast(Control.Parent.Parent, DockSite)
      End Get
    End Property

    Public Property Width As Integer
      Get
        If Site IsNot Nothing Then Return Site.Width
        Return _width
      End Get
      Set(value As Integer)
        _width = value
        If Site IsNot Nothing AndAlso value > 0 Then Site.Width = value
      End Set
    End Property

  End Class

End Namespace

Namespace DevComponents.DotNetBar

  ''' <summary>The base and canvas colors of the program's theme.</summary>
  Public Class StyleColors
    Public Property BaseColor As Color
    Public Property CanvasColor As Color
  End Class

  ''' <summary>Holds the theme colors that the main window sets.</summary>
  Public Class StyleManager
    Inherits Component

    Public Sub New()
    End Sub

    Public Sub New(container As IContainer)
      container.Add(Me)
    End Sub

    Public Property MetroColorParameters As New StyleColors
  End Class

End Namespace
