' Stand-in for the VisualHint SmartPropertyGrid library: feels (how a row is edited), looks (how
' its value is drawn) and the in-place controls that edit a row's value.
Namespace VisualHint.SmartPropertyGrid

    ''' <summary>A way of editing a value, registered in the grid under a name.</summary>
    Public Class PropertyFeel
        Friend ReadOnly Name As String

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>How a value is drawn; the grid draws it with the in-place control of its feel.</summary>
    Public MustInherit Class PropertyLook
    End Class

    Public Class PropertyCheckboxLook
        Inherits PropertyLook
    End Class

    Public Class PropertyRadioButtonLook
        Inherits PropertyLook
    End Class

    Public Class PropertyMultilineEditLook
        Inherits PropertyLook
    End Class

    ''' <summary>What the grid asks of each in-place control.</summary>
    Friend Interface IInPlaceCtrl
        ''' <summary>Shows the row's current value.</summary>
        Sub ShowValue()
    End Interface

    ''' <summary>
    ''' A text box; the text is converted and written when the row loses focus or Enter is pressed
    ''' (a multiline box takes Enter as a new line).
    ''' </summary>
    Public Class PropInPlaceTextbox
        Inherits Panel
        Implements IInPlaceCtrl

        Private ReadOnly Grid As PropertyGrid
        Private ReadOnly Row As [Property]
        Private ReadOnly _textBox As New TextBox

        Friend Sub New(ByVal grid As PropertyGrid, ByVal row As [Property], ByVal multiline As Boolean)
            Me.Grid = grid
            Me.Row = row
            _textBox.BorderStyle = BorderStyle.None
            _textBox.Multiline = multiline
            _textBox.AcceptsReturn = multiline
            ' Text is typed only where the property can be set and its TypeConverter reads text.
            _textBox.ReadOnly = row.Value.Descriptor.IsReadOnly OrElse Not row.Value.Descriptor.Converter.CanConvertFrom(row.Value, GetType(String))
            _textBox.Dock = DockStyle.Fill
            _textBox.BackColor = grid.BackColor
            Controls.Add(_textBox)
            ' Lines are kept apart by CR LF, as on Windows: Mono's text box gives LF alone, which the
            ' program's line splitting (Utilities.GetTextLines) does not see, so a line was lost.
            AddHandler _textBox.Validating, Sub(sender, e) e.Cancel = Not grid.CommitText(row, If(multiline, _textBox.Text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf), _textBox.Text))
            AddHandler _textBox.KeyDown, AddressOf TextBoxKeyDown
            ShowValue()
        End Sub

        Public ReadOnly Property TextBox As TextBox
            Get
                Return _textBox
            End Get
        End Property

        Private Sub TextBoxKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter AndAlso Not _textBox.Multiline Then
                Grid.CommitText(Row, _textBox.Text)
                e.SuppressKeyPress = True
            End If
        End Sub

        Friend Sub ShowValue() Implements IInPlaceCtrl.ShowValue
            _textBox.Text = Row.Value.GetDisplayString()
            If Row.Value.ForeColor <> Color.Empty Then _textBox.ForeColor = Row.Value.ForeColor
            Invalidate(True)
        End Sub

        ''' <summary>
        ''' Adds a button at the right of the text box (or to the given panel) showing a triangle
        ''' for Up or Down, or three dots for Left.
        ''' </summary>
        Protected Function AddButton(ByVal arrow As ArrowDirection, Optional ByVal container As Control = Nothing) As Button
            Dim button As New Button
            If container Is Nothing Then button.Dock = DockStyle.Right
            button.Width = 18
            button.FlatStyle = FlatStyle.Flat
            button.FlatAppearance.BorderSize = 0
            button.BackColor = SystemColors.Control
            AddHandler button.Paint, Sub(sender, e)
                                         Dim middleX As Integer = button.Width \ 2
                                         Dim middleY As Integer = button.Height \ 2
                                         If arrow = ArrowDirection.Left Then
                                             For dot As Integer = -1 To 1
                                                 e.Graphics.FillRectangle(Brushes.Black, middleX + dot * 4 - 1, middleY + 2, 2, 2)
                                             Next
                                         Else
                                             Dim tip As Integer = middleY + If(arrow = ArrowDirection.Up, -2, 2)
                                             Dim base As Integer = middleY + If(arrow = ArrowDirection.Up, 2, -2)
                                             e.Graphics.FillPolygon(Brushes.Black, New Point() {New Point(middleX - 4, base), New Point(middleX + 4, base), New Point(middleX, tip)})
                                         End If
                                     End Sub
            If container Is Nothing Then Controls.Add(button) Else container.Controls.Add(button)
            Return button
        End Function
    End Class

    ''' <summary>A text box with up and down buttons, which the grid's OnPropertyUpDown steps.</summary>
    Public Class PropInPlaceUpDown
        Inherits PropInPlaceTextbox

        Friend Sub New(ByVal grid As PropertyGrid, ByVal row As [Property])
            MyBase.New(grid, row, False)
            Dim buttons As New Panel
            buttons.Dock = DockStyle.Right
            buttons.Width = 18
            Controls.Add(buttons)
            Dim up As Button = AddButton(ArrowDirection.Up, buttons)
            Dim down As Button = AddButton(ArrowDirection.Down, buttons)
            AddHandler buttons.Layout, Sub()
                                           up.SetBounds(0, 0, buttons.Width, buttons.Height \ 2)
                                           down.SetBounds(0, buttons.Height \ 2, buttons.Width, buttons.Height - buttons.Height \ 2)
                                       End Sub
            AddHandler up.Click, Sub() grid.StepUpDown(row, PropertyUpDownEventArgs.UpDownButtons.Up, TextBox.Text)
            AddHandler down.Click, Sub() grid.StepUpDown(row, PropertyUpDownEventArgs.UpDownButtons.Down, TextBox.Text)
        End Sub
    End Class

    ''' <summary>
    ''' A text box showing the value with a button; the button raises OnPropertyButtonClicked.
    ''' </summary>
    Public Class PropInPlaceButton
        Inherits PropInPlaceTextbox

        Friend Sub New(ByVal grid As PropertyGrid, ByVal row As [Property])
            MyBase.New(grid, row, False)
            Dim button As Button = AddButton(ArrowDirection.Left)
            AddHandler button.Click, Sub() grid.ClickButton(row)
        End Sub
    End Class

    ''' <summary>
    ''' A text box with a button that opens the UITypeEditor of the property's Editor attribute.
    ''' </summary>
    Public Class PropInPlaceUITypeEditor
        Inherits PropInPlaceTextbox

        Friend Sub New(ByVal grid As PropertyGrid, ByVal row As [Property], ByVal editor As Drawing.Design.UITypeEditor)
            MyBase.New(grid, row, False)
            Dim button As Button
            If editor.GetEditStyle(row.Value) = Drawing.Design.UITypeEditorEditStyle.DropDown Then
                button = AddButton(ArrowDirection.Down)
            Else
                button = AddButton(ArrowDirection.Left)
            End If
            AddHandler button.Click, Sub() grid.RunEditor(row, editor)
            If editor.GetPaintValueSupported(row.Value) Then
                ' The editor draws the value (a color's swatch, for one) at the left of the text.
                Dim swatch As New Panel
                swatch.Dock = DockStyle.Left
                swatch.Width = 22
                AddHandler swatch.Paint, Sub(sender, e) editor.PaintValue(row.Value.GetValue(), e.Graphics, New Rectangle(2, 3, 18, swatch.Height - 7))
                Controls.Add(swatch)
            End If
        End Sub
    End Class

    ''' <summary>A drop-down list of the displayed values.</summary>
    Public Class PropInPlaceList
        Inherits Panel
        Implements IInPlaceCtrl

        Private ReadOnly _row As [Property]
        Private ReadOnly _comboBox As New ComboBox
        Private _showing As Boolean

        Friend Sub New(ByVal grid As PropertyGrid, ByVal row As [Property])
            _row = row
            _comboBox.DropDownStyle = ComboBoxStyle.DropDownList
            _comboBox.FlatStyle = FlatStyle.Flat
            _comboBox.Dock = DockStyle.Fill
            _comboBox.Items.AddRange(row.Value.GetDisplayedValues())
            Controls.Add(_comboBox)
            AddHandler _comboBox.SelectedIndexChanged, Sub()
                                                           If Not _showing AndAlso _comboBox.SelectedIndex >= 0 Then grid.CommitValue(row, row.Value.ChoiceValue(_comboBox.SelectedIndex))
                                                       End Sub
            ShowValue()
        End Sub

        ''' <summary>The list has no text box to edit, so this is Nothing.</summary>
        Public ReadOnly Property TextBox As TextBox
            Get
                Return Nothing
            End Get
        End Property

        Friend Sub ShowValue() Implements IInPlaceCtrl.ShowValue
            _showing = True
            _comboBox.SelectedItem = _row.Value.GetDisplayString()
            _showing = False
        End Sub
    End Class

    ''' <summary>
    ''' Choices shown as check boxes or radio buttons, one per line: a Boolean gets one box, an
    ''' enumeration one per displayed value. With check boxes each box sets one bit of the
    ''' enumeration. A choice is written at once when RealtimeChange is True, else when the row
    ''' loses focus.
    ''' </summary>
    Public MustInherit Class PropInPlaceChoices
        Inherits Panel
        Implements IInPlaceCtrl

        Private ReadOnly _grid As PropertyGrid
        Private ReadOnly _row As [Property]
        Private ReadOnly _buttons As New List(Of ButtonBase)
        Private ReadOnly _values As New List(Of Object)
        Private _showing As Boolean
        Private _pending As Boolean

        Friend Sub New(ByVal grid As PropertyGrid, ByVal row As [Property])
            _grid = grid
            _row = row
            Dim displayed As String() = row.Value.GetDisplayedValues()
            If Not row.Value.IsBoolean Then
                For i As Integer = 0 To displayed.Length - 1
                    Dim choice As Object = row.Value.ChoiceValue(i)
                    ' A member without bits (None) has no check box of its own.
                    If IsCheckbox AndAlso row.Value.IsEnum AndAlso Convert.ToInt64(choice) = 0 Then Continue For
                    AddChoice(displayed(i), choice)
                Next
            Else
                AddChoice(If(IsCheckbox, String.Empty, displayed(0)), True)
                If Not IsCheckbox Then AddChoice(displayed(1), False)
            End If
            AddHandler Leave, Sub() Commit()
            ShowValue()
        End Sub

        Public Property RealtimeChange As Boolean

        Protected MustOverride ReadOnly Property IsCheckbox As Boolean

        Private Sub AddChoice(ByVal text As String, ByVal value As Object)
            Dim button As ButtonBase
            If IsCheckbox Then
                Dim box As New CheckBox
                AddHandler box.CheckedChanged, AddressOf ChoiceChanged
                button = box
            Else
                Dim radio As New RadioButton
                AddHandler radio.CheckedChanged, AddressOf ChoiceChanged
                button = radio
            End If
            button.Text = text
            button.AutoSize = False
            button.Left = 2
            button.Top = _buttons.Count * _grid.RowHeight
            button.Height = _grid.RowHeight
            button.Width = 400
            _buttons.Add(button)
            _values.Add(value)
            Controls.Add(button)
        End Sub

        Private Function IsChecked(ByVal index As Integer) As Boolean
            If IsCheckbox Then Return DirectCast(_buttons(index), CheckBox).Checked
            Return DirectCast(_buttons(index), RadioButton).Checked
        End Function

        Private Sub ChoiceChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            If _showing Then Return
            If Not IsCheckbox AndAlso Not DirectCast(sender, RadioButton).Checked Then Return
            _pending = True
            If RealtimeChange Then Commit()
        End Sub

        ''' <summary>The value the boxes stand for: the checked bits, or the checked choice.</summary>
        Private Function CheckedValue() As Object
            If _row.Value.IsBoolean Then Return IsChecked(0)
            If IsCheckbox AndAlso _row.Value.IsEnum Then
                Dim bits As Long = 0
                For i As Integer = 0 To _buttons.Count - 1
                    If IsChecked(i) Then bits = bits Or Convert.ToInt64(_values(i))
                Next
                Return [Enum].ToObject(_row.Value.Descriptor.PropertyType, bits)
            End If
            For i As Integer = 0 To _buttons.Count - 1
                If IsChecked(i) Then Return _values(i)
            Next
            Return _row.Value.GetValue()
        End Function

        Private Sub Commit()
            If Not _pending Then Return
            _pending = False
            _grid.CommitValue(_row, CheckedValue())
        End Sub

        Friend Sub ShowValue() Implements IInPlaceCtrl.ShowValue
            _showing = True
            Dim current As Object = _row.Value.GetValue()
            For i As Integer = 0 To _buttons.Count - 1
                Dim isOn As Boolean
                If _row.Value.IsBoolean Then
                    isOn = CBool(current) = CBool(_values(i))
                ElseIf IsCheckbox AndAlso _row.Value.IsEnum Then
                    Dim bits As Long = Convert.ToInt64(_values(i))
                    isOn = (Convert.ToInt64(current) And bits) = bits
                Else
                    isOn = Object.Equals(current, _values(i))
                End If
                If IsCheckbox Then
                    DirectCast(_buttons(i), CheckBox).Checked = isOn
                Else
                    DirectCast(_buttons(i), RadioButton).Checked = isOn
                End If
            Next
            _showing = False
        End Sub
    End Class

    Public Class PropInPlaceCheckbox
        Inherits PropInPlaceChoices

        Friend Sub New(ByVal grid As PropertyGrid, ByVal row As [Property])
            MyBase.New(grid, row)
        End Sub

        Protected Overrides ReadOnly Property IsCheckbox As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class PropInPlaceRadioButton
        Inherits PropInPlaceChoices

        Friend Sub New(ByVal grid As PropertyGrid, ByVal row As [Property])
            MyBase.New(grid, row)
        End Sub

        Protected Overrides ReadOnly Property IsCheckbox As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

End Namespace
