Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Properties.Editors
''' <summary>
''' Edits the text of a text block in a drop-down multi-line text box. Enter starts a new line;
''' the text is taken when the drop-down closes, and Escape gives the old text back.
''' TextElement.Text cuts it to 1000 characters.
''' </summary>
Public Class EditorMultiLineText
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Dim service As IWindowsFormsEditorService = Nothing
        If provider IsNot Nothing Then service = TryCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If service Is Nothing Then Return value
        Dim cancelled As Boolean
        Using box As New TextBox
            box.Multiline = True
            box.AcceptsReturn = True
            box.ScrollBars = ScrollBars.Vertical
            box.WordWrap = True
            box.MaxLength = 1000
            box.Size = New Size(250, 120)
            box.Text = CStr(value)
            AddHandler box.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                        If e.KeyCode = Keys.Escape Then
                                            cancelled = True
                                            service.CloseDropDown()
                                        End If
                                    End Sub
            service.DropDownControl(box)
            If cancelled Then Return value
            Return box.Text
        End Using
    End Function
End Class
End Namespace
