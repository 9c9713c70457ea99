' Stand-in for the VisualHint SmartPropertyGrid library, which no package registry serves.
' Only the members that the program calls, written from its callers; the grid binds its rows to
' real properties by reflection and does the real work with Windows Forms.
Imports System.Windows.Forms.Design

Namespace VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' A grid with one row per property (label at the left, in-place editor at the right) and a
    ''' comment area below that shows the selected row's comment. Rows are categories or properties
    ''' bound to a property of an object; an edit writes the property and calls OnPropertyChanged.
    ''' </summary>
    Public Class PropertyGrid
        Inherits UserControl
        Implements IWindowsFormsEditorService

        Public Enum ValueNotValidBehaviorModes
            IgnoreAndRestore
            StayOnField
        End Enum

        Public Enum ToolTipModes
            None
            TooltipForLabel
            TooltipForValue
            TooltipForBoth
        End Enum

        Public Event PropertyExpanded As EventHandler(Of PropertyExpandedEventArgs)

        Private ReadOnly _roots As New List(Of [Property])
        Private ReadOnly _feels As New Dictionary(Of String, PropertyFeel)
        Private ReadOnly _rowsPanel As New Panel
        Private ReadOnly _commentPanel As New Panel
        Private ReadOnly _commentTitle As New Label
        Private ReadOnly _commentText As New Label
        Private ReadOnly _toolTip As New ToolTip
        Private ReadOnly _rowControls As New Dictionary(Of [Property], Control)
        Private _selected As [Property]
        Private _updateCount As Integer
        Private _rebuildPending As Boolean
        Private _dropDown As ToolStripDropDown

#Region "Construction"
        Public Sub New()
            For Each name As String In New String() {"checkbox", "radiobutton", "editupdown", "list", "editbutton", "multilineedit"}
                _feels.Add(name, New PropertyFeel(name))
            Next
            _rowsPanel.Dock = DockStyle.Fill
            _rowsPanel.AutoScroll = True
            _commentPanel.Dock = DockStyle.Bottom
            _commentPanel.Padding = New Padding(4)
            _commentPanel.BorderStyle = BorderStyle.FixedSingle
            _commentText.Dock = DockStyle.Fill
            _commentTitle.Dock = DockStyle.Top
            _commentTitle.AutoSize = False
            OnFontChanged(System.EventArgs.Empty)
            _commentPanel.Controls.Add(_commentText)
            _commentPanel.Controls.Add(_commentTitle)
            Controls.Add(_rowsPanel)
            Controls.Add(_commentPanel)
            AddHandler _rowsPanel.Resize, Sub() FitRowWidths()
        End Sub
#End Region

#Region "Appearance"
        ''' <summary>The comment's title is the grid's font in bold; rows take the font when rebuilt.</summary>
        Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)
            MyBase.OnFontChanged(e)
            _commentTitle.Font = New Font(Font, FontStyle.Bold)
            _commentTitle.Height = Font.Height + 4
            ScheduleRebuild()
        End Sub

        Private _propertyVerticalMargin As Integer = 2
        ''' <summary>Space above and below the text of a row.</summary>
        Public Property PropertyVerticalMargin As Integer
            Get
                Return _propertyVerticalMargin
            End Get
            Set(ByVal value As Integer)
                _propertyVerticalMargin = value
                ScheduleRebuild()
            End Set
        End Property

        Public Property HighlightedTextColor As Color = SystemColors.HighlightText
        ''' <summary>Back color of the label column.</summary>
        Public Property GridBackColor As Color = SystemColors.Window
        Public Property GridForeColor As Color = SystemColors.ControlText
        ''' <summary>Color of the lines between rows and of category rows.</summary>
        Public Property GridColor As Color = SystemColors.Control
        Public Property SelectedBackColor As Color = SystemColors.Highlight
        Public Property SelectedNotFocusedBackColor As Color = SystemColors.Control
        Public Property ValueNotValidBehaviorMode As ValueNotValidBehaviorModes
        Public Property ToolTipMode As ToolTipModes
        ''' <summary>Indents rows one more step, so even top rows leave room for the expand sign.</summary>
        Public Property ShowAdditionalIndentation As Boolean
        Public Property ImageList As ImageList

        Public Property CommentsVisibility As Boolean
            Get
                Return _commentPanel.Visible
            End Get
            Set(ByVal value As Boolean)
                _commentPanel.Visible = value
            End Set
        End Property

        Public Property CommentsHeight As Integer
            Get
                Return _commentPanel.Height
            End Get
            Set(ByVal value As Integer)
                _commentPanel.Height = value
            End Set
        End Property

        Friend ReadOnly Property RowHeight As Integer
            Get
                Return Font.Height + 2 * PropertyVerticalMargin
            End Get
        End Property
#End Region

#Region "Building the rows"
        Public Function GetRegisteredFeel(ByVal name As String) As PropertyFeel
            Dim feel As PropertyFeel = Nothing
            _feels.TryGetValue(name, feel)
            Return feel
        End Function

        Public Function AppendRootCategory(ByVal id As Integer, ByVal label As String) As PropertyEnumerator
            Return Append(Nothing, New [Property](id, label, Nothing))
        End Function

        Public Function AppendSubCategory(ByVal parent As PropertyEnumerator, ByVal id As Integer, ByVal label As String) As PropertyEnumerator
            Return Append(parent.Property, New [Property](id, label, Nothing))
        End Function

        ''' <summary>
        ''' Adds a row under parent bound to the property propertyName of target.
        ''' </summary>
        Public Function AppendProperty(ByVal parent As PropertyEnumerator, ByVal id As Integer, ByVal label As String, ByVal target As Object, ByVal propertyName As String, Optional ByVal comment As String = "") As PropertyEnumerator
            Dim value As New PropertyValue(target, propertyName)
            value.Grid = Me
            Dim row As New [Property](id, label, value)
            row.Comment = comment
            Return Append(parent.Property, row)
        End Function

        Private Function Append(ByVal parent As [Property], ByVal row As [Property]) As PropertyEnumerator
            Dim siblings As List(Of [Property]) = If(parent Is Nothing, _roots, parent.Children)
            row.Parent = parent
            siblings.Add(row)
            ScheduleRebuild()
            Return New PropertyEnumerator(siblings, siblings.Count - 1)
        End Function

        Public Sub Clear()
            _roots.Clear()
            _selected = Nothing
            ShowComment()
            ScheduleRebuild()
        End Sub

        Public Sub BeginUpdate()
            _updateCount += 1
        End Sub

        Public Sub EndUpdate()
            If _updateCount > 0 Then _updateCount -= 1
            If _updateCount = 0 Then Rebuild()
        End Sub

        ''' <summary>An enumerator on the first top-level row.</summary>
        Public ReadOnly Property FirstProperty As PropertyEnumerator
            Get
                Return New PropertyEnumerator(_roots, 0)
            End Get
        End Property

        ''' <summary>The first row with this id, or Nothing.</summary>
        Public Function FindProperty(ByVal id As Integer) As PropertyEnumerator
            Return FindIn(_roots, id)
        End Function

        Private Shared Function FindIn(ByVal siblings As List(Of [Property]), ByVal id As Integer) As PropertyEnumerator
            For i As Integer = 0 To siblings.Count - 1
                If siblings(i).Id = id Then Return New PropertyEnumerator(siblings, i)
                Dim found As PropertyEnumerator = FindIn(siblings(i).Children, id)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        Private Function EnumeratorFor(ByVal row As [Property]) As PropertyEnumerator
            Dim siblings As List(Of [Property]) = If(row.Parent Is Nothing, _roots, row.Parent.Children)
            Return New PropertyEnumerator(siblings, siblings.IndexOf(row))
        End Function

        Public Sub EnableProperty(ByVal propertyEnum As PropertyEnumerator, ByVal enable As Boolean)
            propertyEnum.Property.Enabled = enable
            Dim rowControl As Control = Nothing
            If _rowControls.TryGetValue(propertyEnum.Property, rowControl) Then rowControl.Enabled = enable
        End Sub

        ''' <summary>Expands or collapses a row; an enumerator past the end is ignored.</summary>
        Public Sub ExpandProperty(ByVal propertyEnum As PropertyEnumerator, ByVal expand As Boolean)
            Dim row As [Property] = propertyEnum.Property
            If row Is Nothing OrElse row.Expanded = expand Then Return
            row.Expanded = expand
            ScheduleRebuild()
            OnPropertyExpanded(New PropertyExpandedEventArgs(EnumeratorFor(row), expand))
        End Sub

        Public Sub ExpandAllProperties(ByVal expand As Boolean)
            BeginUpdate()
            ExpandAll(_roots, expand)
            EndUpdate()
        End Sub

        Private Sub ExpandAll(ByVal siblings As List(Of [Property]), ByVal expand As Boolean)
            For i As Integer = 0 To siblings.Count - 1
                If siblings(i).Children.Count > 0 Then ExpandProperty(New PropertyEnumerator(siblings, i), expand)
                ExpandAll(siblings(i).Children, expand)
            Next
        End Sub

        ''' <summary>
        ''' Rows are made once the caller has set their feels: on the next message, or at EndUpdate,
        ''' Refresh or handle creation.
        ''' </summary>
        Private Sub ScheduleRebuild()
            If _rebuildPending OrElse _updateCount > 0 Then
                _rebuildPending = True
                Return
            End If
            _rebuildPending = True
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(Sub() If _rebuildPending AndAlso _updateCount = 0 Then Rebuild()))
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
            MyBase.OnHandleCreated(e)
            If _rebuildPending Then Rebuild()
        End Sub

        ''' <summary>Brings every row up to date with its object, then repaints.</summary>
        Public Overrides Sub Refresh()
            If _rebuildPending Then
                Rebuild()
            Else
                ShowValues()
            End If
            MyBase.Refresh()
        End Sub

        ''' <summary>Makes a control for each visible row, replacing the old ones.</summary>
        Private Sub Rebuild()
            _rebuildPending = False
            _rowsPanel.SuspendLayout()
            Dim oldRows As Control() = _rowsPanel.Controls.Cast(Of Control)().ToArray()
            _rowsPanel.Controls.Clear()
            ' A row may be rebuilt from inside its own event handler, so the old controls go later.
            If IsHandleCreated Then
                BeginInvoke(New MethodInvoker(Sub() Array.ForEach(oldRows, Sub(c) c.Dispose())))
            Else
                Array.ForEach(oldRows, Sub(c) c.Dispose())
            End If
            _rowControls.Clear()
            ' Rows are placed from the top of the scrolled area, then the scroll position comes back.
            Dim scrolled As Point = _rowsPanel.AutoScrollPosition
            _rowsPanel.AutoScrollPosition = Point.Empty
            Dim top As Integer = 0
            AddRows(_roots, If(ShowAdditionalIndentation, 1, 0), top)
            _rowsPanel.ResumeLayout()
            FitRowWidths()
            _rowsPanel.AutoScrollPosition = New Point(-scrolled.X, -scrolled.Y)
        End Sub

        Private Sub AddRows(ByVal siblings As List(Of [Property]), ByVal depth As Integer, ByRef top As Integer)
            For Each row As [Property] In siblings
                Dim rowControl As Control = MakeRow(row, depth)
                rowControl.Top = top
                top += rowControl.Height
                If row.Expanded Then AddRows(row.Children, depth + 1, top)
            Next
        End Sub

        Private Function MakeRow(ByVal row As [Property], ByVal depth As Integer) As Control
            Dim rowPanel As New Panel
            rowPanel.Height = RowHeight * Math.Max(1, row.HeightMultiplier) + 1
            rowPanel.BackColor = GridColor
            rowPanel.Enabled = row.Enabled
            Dim label As New Label
            label.AutoSize = False
            label.Height = rowPanel.Height - 1
            label.TextAlign = ContentAlignment.TopLeft
            label.AutoEllipsis = True
            Dim image As Image = Nothing
            If ImageList IsNot Nothing AndAlso row.ImageIndex >= 0 AndAlso row.ImageIndex < ImageList.Images.Count Then image = ImageList.Images(row.ImageIndex)
            ' The expand sign, then the row's image from ImageList, then the label text.
            Dim indent As Integer = depth * 14
            label.Padding = New Padding(indent + 14 + If(image Is Nothing, 0, 18), PropertyVerticalMargin, 0, 0)
            label.Text = row.DisplayName
            label.ForeColor = GridForeColor
            label.BackColor = If(row.IsCategory, GridColor, GridBackColor)
            If row.IsCategory Then label.Font = New Font(Font, FontStyle.Bold)
            If ToolTipMode = ToolTipModes.TooltipForLabel OrElse ToolTipMode = ToolTipModes.TooltipForBoth Then _toolTip.SetToolTip(label, row.DisplayName)
            AddHandler label.Paint, Sub(sender, e)
                                        Dim middle As Integer = PropertyVerticalMargin + Font.Height \ 2
                                        If row.Children.Count > 0 Then
                                            Dim box As New Rectangle(indent + 2, middle - 4, 8, 8)
                                            e.Graphics.DrawRectangle(Pens.Gray, box)
                                            e.Graphics.DrawLine(Pens.Black, box.Left + 2, middle, box.Right - 2, middle)
                                            If Not row.Expanded Then e.Graphics.DrawLine(Pens.Black, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2)
                                        End If
                                        If image IsNot Nothing Then e.Graphics.DrawImage(image, indent + 14, middle - 8, 16, 16)
                                    End Sub
            AddHandler label.MouseDown, Sub(sender, e)
                                            SelectRow(row)
                                            If row.Children.Count > 0 AndAlso (e.Clicks > 1 OrElse e.X < indent + 14) Then ExpandProperty(EnumeratorFor(row), Not row.Expanded)
                                        End Sub
            rowPanel.Controls.Add(label)
            rowPanel.Tag = label
            If Not row.IsCategory Then
                Dim editor As Control = MakeInPlaceCtrl(row)
                editor.BackColor = BackColor
                editor.ForeColor = GridForeColor
                editor.Height = label.Height
                If ToolTipMode = ToolTipModes.TooltipForValue OrElse ToolTipMode = ToolTipModes.TooltipForBoth Then _toolTip.SetToolTip(editor, row.Value.GetDisplayString())
                AddHandler editor.Enter, Sub() SelectRow(row)
                rowPanel.Controls.Add(editor)
                _rowsPanel.Controls.Add(rowPanel)
                _rowControls(row) = rowPanel
                OnInPlaceCtrlVisible(New InPlaceCtrlVisibleEventArgs(EnumeratorFor(row), editor))
            Else
                _rowsPanel.Controls.Add(rowPanel)
                _rowControls(row) = rowPanel
            End If
            If row Is _selected Then PaintSelection(row)
            Return rowPanel
        End Function

        ''' <summary>The in-place control of the row's feel, or of its value type when it has none.</summary>
        Private Function MakeInPlaceCtrl(ByVal row As [Property]) As Control
            Dim editor As Drawing.Design.UITypeEditor = row.Value.GetEditor()
            Dim forced As Boolean = row.Value.Descriptor.Attributes.OfType(Of ForceEditorAttribute)().Any()
            If editor IsNot Nothing AndAlso (row.Feel Is Nothing OrElse forced) Then Return New PropInPlaceUITypeEditor(Me, row, editor)
            Dim feelName As String = If(row.Feel Is Nothing, String.Empty, row.Feel.Name)
            If feelName.Length = 0 AndAlso row.Value.GetDisplayedValues().Length > 0 Then feelName = "list"
            Select Case feelName
                Case "checkbox"
                    Return New PropInPlaceCheckbox(Me, row)
                Case "radiobutton"
                    Return New PropInPlaceRadioButton(Me, row)
                Case "editupdown"
                    Return New PropInPlaceUpDown(Me, row)
                Case "list"
                    Return New PropInPlaceList(Me, row)
                Case "editbutton"
                    Return New PropInPlaceButton(Me, row)
                Case Else
                    Return New PropInPlaceTextbox(Me, row, feelName = "multilineedit")
            End Select
        End Function

        ''' <summary>The label column takes half the width, the editor the rest.</summary>
        Private Sub FitRowWidths()
            Dim width As Integer = _rowsPanel.ClientSize.Width
            For Each rowPanel As Control In _rowsPanel.Controls
                rowPanel.Width = width
                Dim label As Control = DirectCast(rowPanel.Tag, Control)
                label.Width = If(rowPanel.Controls.Count > 1, width \ 2, width)
                If rowPanel.Controls.Count > 1 Then
                    rowPanel.Controls(1).Left = label.Width + 1
                    rowPanel.Controls(1).Width = Math.Max(0, width - label.Width - 1)
                End If
            Next
        End Sub

        Private Sub ShowValues()
            For Each rowControl As Control In _rowControls.Values
                If rowControl.Controls.Count > 1 Then DirectCast(rowControl.Controls(1), IInPlaceCtrl).ShowValue()
            Next
        End Sub
#End Region

#Region "Selection and comments"
        Private Sub SelectRow(ByVal row As [Property])
            If row Is _selected Then Return
            Dim previous As [Property] = _selected
            _selected = row
            If previous IsNot Nothing Then PaintSelection(previous)
            PaintSelection(row)
            ShowComment()
            OnPropertySelected(New PropertySelectedEventArgs(EnumeratorFor(row)))
        End Sub

        Private Sub PaintSelection(ByVal row As [Property])
            Dim rowControl As Control = Nothing
            If Not _rowControls.TryGetValue(row, rowControl) Then Return
            Dim label As Control = DirectCast(rowControl.Tag, Control)
            If row Is _selected Then
                label.BackColor = If(ContainsFocus, SelectedBackColor, SelectedNotFocusedBackColor)
                label.ForeColor = If(ContainsFocus, HighlightedTextColor, GridForeColor)
            Else
                label.BackColor = If(row.IsCategory, GridColor, GridBackColor)
                label.ForeColor = GridForeColor
            End If
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
            MyBase.OnEnter(e)
            If _selected IsNot Nothing Then PaintSelection(_selected)
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
            MyBase.OnLeave(e)
            If _selected IsNot Nothing Then PaintSelection(_selected)
        End Sub

        Private Sub ShowComment()
            _commentTitle.Text = If(_selected Is Nothing, String.Empty, _selected.DisplayName)
            _commentText.Text = If(_selected Is Nothing, String.Empty, _selected.Comment)
        End Sub
#End Region

#Region "Edits"
        ''' <summary>
        ''' Converts the text and writes it. Text that does not convert or is refused by a validator
        ''' is restored, or kept for the user to correct (False) under StayOnField.
        ''' </summary>
        Friend Function CommitText(ByVal row As [Property], ByVal text As String) As Boolean
            If text = row.Value.GetDisplayString() Then Return True
            If row.Value.SetValueFromString(text) Then
                Changed(row)
                Return True
            End If
            If ValueNotValidBehaviorMode = ValueNotValidBehaviorModes.StayOnField Then Return False
            ShowValues()
            Return True
        End Function

        Friend Sub CommitValue(ByVal row As [Property], ByVal value As Object)
            If Object.Equals(value, row.Value.GetValue()) Then Return
            If row.Value.SetValue(value) Then Changed(row) Else ShowValues()
        End Sub

        Private Sub Changed(ByVal row As [Property])
            OnPropertyChanged(New PropertyChangedEventArgs(EnumeratorFor(row)))
            ShowValues()
        End Sub

        Friend Sub StepUpDown(ByVal row As [Property], ByVal button As PropertyUpDownEventArgs.UpDownButtons, ByVal text As String)
            SelectRow(row)
            Dim e As New PropertyUpDownEventArgs(EnumeratorFor(row), button, text)
            OnPropertyUpDown(e)
            If Not CommitText(row, e.Value) Then ShowValues()
        End Sub

        Friend Sub ClickButton(ByVal row As [Property])
            SelectRow(row)
            OnPropertyButtonClicked(New PropertyButtonClickedEventArgs(EnumeratorFor(row)))
            ShowValues()
        End Sub

        ''' <summary>Opens the row's UITypeEditor and writes the value it returns.</summary>
        Friend Sub RunEditor(ByVal row As [Property], ByVal editor As Drawing.Design.UITypeEditor)
            SelectRow(row)
            Dim value As Object = editor.EditValue(row.Value, row.Value, row.Value.GetValue())
            CommitValue(row, value)
        End Sub

        Private Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
            If _dropDown IsNot Nothing Then _dropDown.Close()
        End Sub

        ''' <summary>Shows the editor's control below the selected row until it is closed.</summary>
        Private Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
            _dropDown = New ToolStripDropDown
            _dropDown.Items.Add(New ToolStripControlHost(control))
            Dim rowControl As Control = Nothing
            Dim where As Point = Point.Empty
            If _selected IsNot Nothing AndAlso _rowControls.TryGetValue(_selected, rowControl) Then where = rowControl.PointToScreen(New Point(rowControl.Width \ 2, rowControl.Height))
            _dropDown.Show(where)
            Do While _dropDown.Visible
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            ' Not disposed: under Mono a disposed drop-down makes the next modal dialog fail as it closes.
            _dropDown.Items.Clear()
            _dropDown = Nothing
        End Sub

        Private Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return dialog.ShowDialog(Me)
        End Function
#End Region

#Region "Overridable event methods"
        ''' <summary>
        ''' The next five methods have empty bodies in this stub, so a change, a button click, an
        ''' up-down step, a selection or a shown in-place control reaches a caller only through an
        ''' override in a derived grid; the library's grid also raises a matching event from each of
        ''' these methods.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        End Sub

        Protected Overridable Sub OnPropertyButtonClicked(ByVal e As PropertyButtonClickedEventArgs)
        End Sub

        ''' <summary>The handler sets e.Value to the stepped text.</summary>
        Protected Overridable Sub OnPropertyUpDown(ByVal e As PropertyUpDownEventArgs)
        End Sub

        Protected Overridable Sub OnPropertySelected(ByVal e As PropertySelectedEventArgs)
        End Sub

        Protected Overridable Sub OnInPlaceCtrlVisible(ByVal e As InPlaceCtrlVisibleEventArgs)
        End Sub

        Protected Overridable Sub OnPropertyExpanded(ByVal e As PropertyExpandedEventArgs)
            RaiseEvent PropertyExpanded(Me, e)
        End Sub
#End Region

    End Class

End Namespace
