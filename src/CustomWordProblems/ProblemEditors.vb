Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.WordProblems

Namespace CustomWordProblems

''' <summary>
''' Edits the objects put in for object tags: one row each, with Active, Singular and Plural.
''' ProblemObjects gives back a new collection from the rows; rows without a singular are left out.
''' </summary>
Public Class ProblemObjectsEditor
    Inherits Form

    Friend ReadOnly GridObjects As New DataGridView With {.Dock = DockStyle.Fill, .Name = "GridObjects"}

    Public Sub New(ByVal problemObjects As TCollection(Of ProblemObject))
        Text = "Problem Objects"
        ClientSize = New Size(420, 320)
        StartPosition = FormStartPosition.CenterParent
        GridObjects.Columns.Add(New DataGridViewCheckBoxColumn With {.HeaderText = "Active", .Width = 50})
        GridObjects.Columns.Add("Singular", "Singular")
        GridObjects.Columns.Add("Plural", "Plural")
        For Each problemObject As ProblemObject In problemObjects
            GridObjects.Rows.Add(problemObject.Active, problemObject.Singular, problemObject.Plural)
        Next
        Controls.Add(GridObjects)
        Controls.Add(DialogButtons(Me))
    End Sub

    Public ReadOnly Property ProblemObjects As TCollection(Of ProblemObject)
        Get
            Dim result As New TCollection(Of ProblemObject)
            For Each row As DataGridViewRow In GridObjects.Rows
                If row.IsNewRow OrElse String.IsNullOrWhiteSpace(CStr(row.Cells(1).Value)) Then Continue For
                result.Add(New ProblemObject With {.Active = CBool(If(row.Cells(0).Value, False)), .Singular = CStr(row.Cells(1).Value).Trim(), .Plural = CStr(If(row.Cells(2).Value, String.Empty)).Trim()})
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The OK and Cancel buttons along the bottom of an editor.
    ''' </summary>
    Friend Shared Function DialogButtons(ByVal form As Form) As FlowLayoutPanel
        Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
        Dim cancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel, .Name = "ButtonCancel"}
        Dim ok As New Button With {.Text = "&OK", .DialogResult = DialogResult.OK, .Name = "ButtonOk"}
        panel.Controls.Add(cancel)
        panel.Controls.Add(ok)
        form.CancelButton = cancel
        Return panel
    End Function

End Class

''' <summary>
''' Edits the names put in for name tags: one row each, with Active, Name and Gender (male or
''' female). ProblemNames gives back a new collection from the rows; rows without a name are left
''' out.
''' </summary>
Public Class ProblemNamesEditor
    Inherits Form

    Friend ReadOnly GridNames As New DataGridView With {.Dock = DockStyle.Fill, .Name = "GridNames"}

    Public Sub New(ByVal problemNames As TCollection(Of ProblemName))
        Text = "Problem Names"
        ClientSize = New Size(420, 320)
        StartPosition = FormStartPosition.CenterParent
        GridNames.Columns.Add(New DataGridViewCheckBoxColumn With {.HeaderText = "Active", .Width = 50})
        GridNames.Columns.Add("Name", "Name")
        Dim gender As New DataGridViewComboBoxColumn With {.HeaderText = "Gender"}
        gender.Items.AddRange("male", "female")
        GridNames.Columns.Add(gender)
        For Each problemName As ProblemName In problemNames
            GridNames.Rows.Add(problemName.Active, problemName.Name, If(problemName.Gender = "female", "female", "male"))
        Next
        Controls.Add(GridNames)
        Controls.Add(ProblemObjectsEditor.DialogButtons(Me))
    End Sub

    Public ReadOnly Property ProblemNames As TCollection(Of ProblemName)
        Get
            Dim result As New TCollection(Of ProblemName)
            For Each row As DataGridViewRow In GridNames.Rows
                If row.IsNewRow OrElse String.IsNullOrWhiteSpace(CStr(row.Cells(1).Value)) Then Continue For
                Dim problemName As New ProblemName With {.Index = result.Count, .Active = CBool(If(row.Cells(0).Value, False)), .Name = CStr(row.Cells(1).Value).Trim(), .Gender = CStr(If(row.Cells(2).Value, "male"))}
                problemName.SetPronouns()
                result.Add(problemName)
            Next
            Return result
        End Get
    End Property

End Class

''' <summary>
''' Edits the problem templates: the list on the left (checked = active), and for the selected one
''' its question template, formula and answer template. Check shows the template filled with
''' names, objects and numbers. ProblemTemplates is the edited collection.
''' </summary>
Public Class WordProblemsTemplateEditor
    Inherits Form

    Private ReadOnly _templates As TCollection(Of WordProblemTemplate)
    Private ReadOnly _numberFormat As NumberFormatType
    Private ReadOnly _names As TCollection(Of ProblemName)
    Private ReadOnly _objects As TCollection(Of ProblemObject)
    Private _loading As Boolean

    Friend WithEvents ListTemplates As New CheckedListBox With {.Location = New Point(12, 12), .Size = New Size(220, 300), .CheckOnClick = True, .Name = "ListTemplates"}
    Friend WithEvents TextBoxQuestion As New TextBox With {.Location = New Point(244, 30), .Size = New Size(330, 150), .Multiline = True, .ScrollBars = ScrollBars.Vertical, .Name = "TextBoxQuestion"}
    Friend WithEvents TextBoxFormula As New TextBox With {.Location = New Point(244, 204), .Size = New Size(330, 22), .Name = "TextBoxFormula"}
    Friend WithEvents TextBoxAnswer As New TextBox With {.Location = New Point(244, 250), .Size = New Size(330, 22), .Name = "TextBoxAnswer"}
    Friend WithEvents ButtonAdd As New Button With {.Text = "&Add", .Location = New Point(12, 320), .Size = New Size(70, 26)}
    Friend WithEvents ButtonRemove As New Button With {.Text = "&Remove", .Location = New Point(88, 320), .Size = New Size(70, 26)}
    Friend WithEvents ButtonCheck As New Button With {.Text = "C&heck", .Location = New Point(244, 284), .Size = New Size(80, 26)}

    Public Sub New(ByVal templates As TCollection(Of WordProblemTemplate), ByVal numberFormat As NumberFormatType, ByVal names As TCollection(Of ProblemName), ByVal objects As TCollection(Of ProblemObject))
        _templates = templates
        _numberFormat = numberFormat
        _names = names
        _objects = objects
        Text = "Problem Templates"
        ClientSize = New Size(590, 390)
        StartPosition = FormStartPosition.CenterParent
        Controls.AddRange(New Control() {ListTemplates, TextBoxQuestion, TextBoxFormula, TextBoxAnswer, ButtonAdd, ButtonRemove, ButtonCheck,
            New Label With {.Text = "Question template", .Location = New Point(244, 12), .AutoSize = True},
            New Label With {.Text = "Formula", .Location = New Point(244, 186), .AutoSize = True},
            New Label With {.Text = "Answer template", .Location = New Point(244, 232), .AutoSize = True}})
        Controls.Add(ProblemObjectsEditor.DialogButtons(Me))
        For Each template As WordProblemTemplate In _templates
            ListTemplates.Items.Add(ListText(template), template.Active)
        Next
        If ListTemplates.Items.Count > 0 Then ListTemplates.SelectedIndex = 0
    End Sub

    Public ReadOnly Property ProblemTemplates As TCollection(Of WordProblemTemplate)
        Get
            Return _templates
        End Get
    End Property

    Private Shared Function ListText(ByVal template As WordProblemTemplate) As String
        Dim text As String = If(template.QuestionTemplate, String.Empty).Replace(Environment.NewLine, " ")
        Return If(text.Length > 40, text.Substring(0, 40) & "...", text)
    End Function

    Private ReadOnly Property Selected As WordProblemTemplate
        Get
            If ListTemplates.SelectedIndex < 0 Then Return Nothing
            Return _templates(ListTemplates.SelectedIndex)
        End Get
    End Property

    Private Sub ListTemplates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListTemplates.SelectedIndexChanged
        _loading = True
        TextBoxQuestion.Text = If(Selected Is Nothing, String.Empty, Selected.QuestionTemplate)
        TextBoxFormula.Text = If(Selected Is Nothing, String.Empty, Selected.Formula)
        TextBoxAnswer.Text = If(Selected Is Nothing, String.Empty, Selected.AnswerTemplate)
        _loading = False
    End Sub

    Private Sub ListTemplates_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles ListTemplates.ItemCheck
        _templates(e.Index).Active = (e.NewValue = CheckState.Checked)
    End Sub

    Private Sub TextBoxes_TextChanged(sender As Object, e As EventArgs) Handles TextBoxQuestion.TextChanged, TextBoxFormula.TextChanged, TextBoxAnswer.TextChanged
        If _loading OrElse Selected Is Nothing Then Exit Sub
        Selected.QuestionTemplate = TextBoxQuestion.Text
        Selected.Formula = TextBoxFormula.Text
        Selected.AnswerTemplate = TextBoxAnswer.Text
        ListTemplates.Items(ListTemplates.SelectedIndex) = ListText(Selected)
    End Sub

    Private Sub ButtonAdd_Click(sender As Object, e As EventArgs) Handles ButtonAdd.Click
        _templates.Add(New WordProblemTemplate With {.Active = True, .QuestionTemplate = String.Empty, .Formula = String.Empty, .AnswerTemplate = String.Empty})
        ListTemplates.Items.Add(String.Empty, True)
        ListTemplates.SelectedIndex = ListTemplates.Items.Count - 1
        TextBoxQuestion.Focus()
    End Sub

    Private Sub ButtonRemove_Click(sender As Object, e As EventArgs) Handles ButtonRemove.Click
        Dim index As Integer = ListTemplates.SelectedIndex
        If index < 0 Then Exit Sub
        _templates.RemoveAt(index)
        ListTemplates.Items.RemoveAt(index)
        If ListTemplates.Items.Count > 0 Then ListTemplates.SelectedIndex = Math.Min(index, ListTemplates.Items.Count - 1)
    End Sub

    Private Sub ButtonCheck_Click(sender As Object, e As EventArgs) Handles ButtonCheck.Click
        If Selected Is Nothing Then Exit Sub
        Using checker As New WordProblemsTemplateChecker
            checker.ProblemNames = _names
            checker.ProblemObjects = _objects
            checker.NumberFormat = _numberFormat
            checker.TemplateText = Selected.QuestionTemplate
            checker.FormulaText = Selected.Formula
            checker.AnswerText = Selected.AnswerTemplate
            checker.ShowDialog(Me)
        End Using
    End Sub

End Class

End Namespace
