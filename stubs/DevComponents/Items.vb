' Stand-in for the DevComponents DotNetBar items (buttons, check boxes, labels, text boxes and their
' containers), which no package registry serves. Only the members that the program calls, written
' from its callers. Each item shows itself through a Windows Forms control (its View), which the
' hosting ItemPanel or ItemContainer lays out in a row.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace DevComponents.DotNetBar

  ''' <summary>
  ''' An item of a bar, panel or container. Text, Tooltip, Enabled and Visible are passed on to the
  ''' item's View; a click on the View raises Click.
  ''' </summary>
  Public Class BaseItem
    Inherits Component

    Private Shared ReadOnly _sharedToolTip As New ToolTip()
    Private _view As Control
    Private _text As String = ""
    Private _tooltip As String = ""
    Private _enabled As Boolean = True
    Private _visible As Boolean = True
    Private _beginGroup As Boolean

    Public Event Click As EventHandler

    Public Sub New()
      Me.SubItems = New SubItemsCollection(Me)
    End Sub

    Public Property Name As String = ""
    Public ReadOnly Property SubItems As SubItemsCollection

    ''' <summary>The control that shows the item, or Nothing for an item that is not drawn.</summary>
    Public ReadOnly Property View As Control
      Get
        If _view Is Nothing Then
          _view = CreateView()
          If _view IsNot Nothing Then
            _view.Text = _text
            _view.Enabled = _enabled
            _view.Visible = _visible
            If _beginGroup Then _view.Margin = New Padding(_view.Margin.Left + 8, _view.Margin.Top, _view.Margin.Right, _view.Margin.Bottom)
            If _tooltip.Length > 0 Then _sharedToolTip.SetToolTip(_view, _tooltip)
            AddHandler _view.Click, Sub(sender As Object, e As EventArgs) OnClick(e)
          End If
        End If
        Return _view
      End Get
    End Property

    Public Overridable Property Text As String
      Get
        Return _text
      End Get
      Set(value As String)
        _text = If(value, "")
        If _view IsNot Nothing Then _view.Text = _text
      End Set
    End Property

    Public Property Tooltip As String
      Get
        Return _tooltip
      End Get
      Set(value As String)
        _tooltip = If(value, "")
        If _view IsNot Nothing Then _sharedToolTip.SetToolTip(_view, _tooltip)
      End Set
    End Property

    Public Property Enabled As Boolean
      Get
        Return _enabled
      End Get
      Set(value As Boolean)
        _enabled = value
        If _view IsNot Nothing Then _view.Enabled = value
      End Set
    End Property

    Public Property Visible As Boolean
      Get
        Return _visible
      End Get
      Set(value As Boolean)
        _visible = value
        If _view IsNot Nothing Then _view.Visible = value
      End Set
    End Property

    ''' <summary>Starts a new group: the item is set apart from the one before it.</summary>
    Public Property BeginGroup As Boolean
      Get
        Return _beginGroup
      End Get
      Set(value As Boolean)
        _beginGroup = value
      End Set
    End Property

    ''' <summary>Makes the control that shows the item; Nothing for items that are not drawn.</summary>
    Protected Overridable Function CreateView() As Control
      Return Nothing
    End Function

    ''' <summary>Called when an item is added to SubItems.</summary>
    Protected Friend Overridable Sub OnSubItemAdded(item As BaseItem)
    End Sub

    Protected Overridable Sub OnClick(e As EventArgs)
      RaiseEvent Click(Me, e)
    End Sub

  End Class

  ''' <summary>The items of a container; tells its owner of each item added.</summary>
  Public Class SubItemsCollection
    Inherits Collection(Of BaseItem)

    Private ReadOnly _owner As Object

    Public Sub New(owner As Object)
      _owner = owner
    End Sub

    Public Sub AddRange(items As BaseItem())
      For Each item As BaseItem In items
        Me.Add(item)
      Next
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As BaseItem)
      MyBase.InsertItem(index, item)
      If TypeOf _owner Is BaseItem Then
        DirectCast(_owner, BaseItem).OnSubItemAdded(item)
      ElseIf TypeOf _owner Is ItemPanel Then
        DirectCast(_owner, ItemPanel).OnItemAdded(item)
      End If
    End Sub

  End Class

  ''' <summary>A flat button showing an image placed by ImagePosition.</summary>
  Public Class ButtonItem
    Inherits BaseItem

    Private _image As Image
    Private _imagePosition As eImagePosition

    ''' <summary>Whether the item's drop-down is open; setting False closes it.</summary>
    Public Property Expanded As Boolean

    Public Property Image As Image
      Get
        Return _image
      End Get
      Set(value As Image)
        _image = value
        If Me.View IsNot Nothing Then DirectCast(Me.View, Button).Image = value
      End Set
    End Property

    Public Property ImagePosition As eImagePosition
      Get
        Return _imagePosition
      End Get
      Set(value As eImagePosition)
        _imagePosition = value
        DirectCast(Me.View, Button).TextImageRelation = If(value = eImagePosition.Top, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText)
      End Set
    End Property

    Protected Overrides Function CreateView() As Control
      Dim button As New Button()
      button.FlatStyle = FlatStyle.Flat
      button.FlatAppearance.BorderSize = 0
      button.AutoSize = True
      button.AutoSizeMode = AutoSizeMode.GrowAndShrink
      button.Image = _image
      Return button
    End Function

  End Class

  ''' <summary>A check box item; Click is raised after the check changes.</summary>
  Public Class CheckBoxItem
    Inherits BaseItem

    Private ReadOnly Property Box As CheckBox
      Get
        Return DirectCast(Me.View, CheckBox)
      End Get
    End Property

    Public Property Checked As Boolean
      Get
        Return Box.Checked
      End Get
      Set(value As Boolean)
        Box.Checked = value
      End Set
    End Property

    Public Property CheckState As CheckState
      Get
        Return Box.CheckState
      End Get
      Set(value As CheckState)
        Box.CheckState = value
      End Set
    End Property

    Protected Overrides Function CreateView() As Control
      Dim box As New CheckBox()
      box.AutoSize = True
      Return box
    End Function

  End Class

  ''' <summary>A text label item.</summary>
  Public Class LabelItem
    Inherits BaseItem

    Public Property PaddingRight As Integer
      Get
        Return Me.View.Padding.Right
      End Get
      Set(value As Integer)
        Me.View.Padding = New Padding(Me.View.Padding.Left, Me.View.Padding.Top, value, Me.View.Padding.Bottom)
      End Set
    End Property

    Protected Overrides Function CreateView() As Control
      Dim label As New Label()
      label.AutoSize = True
      label.TextAlign = ContentAlignment.MiddleLeft
      label.Anchor = AnchorStyles.Left
      Return label
    End Function

  End Class

  ''' <summary>A text box item of width TextBoxWidth; raises KeyUp from its box.</summary>
  Public Class TextBoxItem
    Inherits BaseItem

    Public Event KeyUp As KeyEventHandler

    Public Property WatermarkColor As Color

    Private ReadOnly Property Box As TextBox
      Get
        Return DirectCast(Me.View, TextBox)
      End Get
    End Property

    Public Overrides Property Text As String
      Get
        Return Box.Text
      End Get
      Set(value As String)
        Box.Text = value
      End Set
    End Property

    Public Property MaxLength As Integer
      Get
        Return Box.MaxLength
      End Get
      Set(value As Integer)
        Box.MaxLength = value
      End Set
    End Property

    Public Property TextBoxWidth As Integer
      Get
        Return Box.Width
      End Get
      Set(value As Integer)
        Box.Width = value
      End Set
    End Property

    Protected Overrides Function CreateView() As Control
      Dim box As New TextBox()
      box.Anchor = AnchorStyles.Left
      AddHandler box.KeyUp, Sub(sender As Object, e As KeyEventArgs) RaiseEvent KeyUp(Me, e)
      Return box
    End Function

  End Class

  ''' <summary>A row of items with ItemSpacing pixels between them.</summary>
  Public Class ItemContainer
    Inherits BaseItem

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property BackgroundStyle As New ElementStyle
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property TitleStyle As New ElementStyle
    Public Property ItemSpacing As Integer
    Public Property VerticalItemAlignment As eVerticalItemsAlignment

    Protected Overrides Function CreateView() As Control
      Dim row As New FlowLayoutPanel()
      row.AutoSize = True
      row.AutoSizeMode = AutoSizeMode.GrowAndShrink
      row.WrapContents = False
      row.Margin = New Padding(0)
      Return row
    End Function

    Protected Friend Overrides Sub OnSubItemAdded(item As BaseItem)
      Dim itemView As Control = item.View
      If itemView Is Nothing Then Return
      itemView.Margin = New Padding(itemView.Margin.Left + ItemSpacing \ 2, itemView.Margin.Top, itemView.Margin.Right + ItemSpacing \ 2, itemView.Margin.Bottom)
      If Me.View.Controls.Count = 0 Then itemView.Margin = New Padding(itemView.Margin.Left + BackgroundStyle.MarginLeft + BackgroundStyle.PaddingLeft, itemView.Margin.Top, itemView.Margin.Right, itemView.Margin.Bottom)
      Me.View.Controls.Add(itemView)
    End Sub

  End Class

  ''' <summary>A panel showing its Items in a row.</summary>
  Public Class ItemPanel
    Inherits FlowLayoutPanel

    Public Sub New()
      Me.Items = New SubItemsCollection(Me)
      Me.WrapContents = False
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property BackgroundStyle As New ElementStyle
    Public Property ContainerControlProcessDialogKey As Boolean
    Public Property DragDropSupport As Boolean
    Public ReadOnly Property Items As SubItemsCollection
    ''' <summary>Stored only; no licence is checked.</summary>
    Public Property LicenseKey As String
    Public Property Style As eDotNetBarStyle

    Friend Sub OnItemAdded(item As BaseItem)
      If item.View IsNot Nothing Then Me.Controls.Add(item.View)
    End Sub

  End Class

End Namespace
