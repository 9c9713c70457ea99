Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Properties.Editors
''' <summary>
''' Edits the text of a text block in a dialog with a multi-line text box, where Enter starts a new
''' line. OK returns the text; Cancel keeps the old text. The box takes at most the 1000
''' characters that TextElement.Text keeps.
''' </summary>
Public Class EditorMultiLineText
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Dim service As IWindowsFormsEditorService = Nothing
        If provider IsNot Nothing Then service = TryCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        Using form As New Form, box As New TextBox, buttons As New FlowLayoutPanel, ok As New Button, cancel As New Button
            Dim f As Font = SystemFonts.MessageBoxFont
            form.Font = New Font(f.Name, 9, f.Style)
            form.Text = "Text"
            form.StartPosition = FormStartPosition.CenterParent
            form.ShowInTaskbar = False
            form.MinimizeBox = False
            form.MaximizeBox = False
            form.Size = New Size(420, 280)
            box.Multiline = True
            box.AcceptsReturn = True
            box.ScrollBars = ScrollBars.Vertical
            box.MaxLength = 1000
            box.Dock = DockStyle.Fill
            box.Text = CStr(value)
            ok.Text = "&OK"
            ok.DialogResult = DialogResult.OK
            cancel.Text = "Cancel"
            cancel.DialogResult = DialogResult.Cancel
            buttons.FlowDirection = FlowDirection.RightToLeft
            buttons.Dock = DockStyle.Bottom
            buttons.Height = ok.Height + 8
            buttons.Controls.Add(cancel)
            buttons.Controls.Add(ok)
            form.Controls.Add(box)
            form.Controls.Add(buttons)
            form.CancelButton = cancel
            Dim result As DialogResult = If(service IsNot Nothing, service.ShowDialog(form), form.ShowDialog())
            ' Lines are returned apart by CR LF, as on Windows, where Mono's text box gives LF alone
            ' and the program's line splitting (Utilities.GetTextLines) dropped all but the last line.
            If result = DialogResult.OK Then Return box.Text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        End Using
        Return value
    End Function
End Class
End Namespace
