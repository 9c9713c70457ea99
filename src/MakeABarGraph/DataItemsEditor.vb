''' <summary>
''' Edits the names of a graph's data labels, one name a line. DataLabels holds a new collection of
''' the same kind as the one given (bar graph or line graph labels); the given one is not changed.
''' </summary>
Public Class DataItemsEditor
    Inherits Form

    Private ReadOnly _textBox As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill, .Name = "TextBoxNames"}
    Private ReadOnly _labels As Object

    Public Sub New(ByVal dataLabels As Object)
        _labels = dataLabels
        Me.Text = "Data Items"
        Me.Size = New Size(300, 320)
        Me.StartPosition = FormStartPosition.CenterParent
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Name = "ButtonCancel"}
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Name = "ButtonOK"}
        buttons.Controls.Add(cancel)
        buttons.Controls.Add(ok)
        Me.Controls.Add(_textBox)
        Me.Controls.Add(buttons)
        Me.AcceptButton = Nothing
        Me.CancelButton = cancel
        Dim names As New List(Of String)
        For Each label As Object In CType(dataLabels, IEnumerable)
            names.Add(CStr(label.Name))
        Next
        _textBox.Text = String.Join(Environment.NewLine, names)
    End Sub

    ''' <summary>
    ''' One label for each line that is not blank.
    ''' </summary>
    Public ReadOnly Property DataLabels As Object
        Get
            Dim collection As Object = Activator.CreateInstance(_labels.GetType())
            Dim labelType As Type = _labels.GetType().GetGenericArguments()(0)
            For Each line As String In _textBox.Lines
                If line.Trim().Length = 0 Then Continue For
                Dim label As Object = Activator.CreateInstance(labelType)
                label.Name = line.Trim()
                collection.Add(label)
            Next
            Return collection
        End Get
    End Property

End Class
