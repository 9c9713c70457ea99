Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Properties.Editors
''' <summary>
''' Edits the pipe list of exponents of Exponents, from -9 to 9, in an EditorExponentsControl2
''' drop-down. The control keeps the value it was given unless OK is pressed.
''' </summary>
Public Class EditorExponents2
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Dim service As IWindowsFormsEditorService = Nothing
        If provider IsNot Nothing Then service = TryCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If service Is Nothing Then Return value
        Using control As New EditorExponentsControl2
            control.EditorService = service
            control.Exponents = CStr(value)
            control.Setup()
            ' A drop-down host may size the control by its preferred size, which the docked table
            ' leaves near zero; the minimum keeps every box in view.
            control.MinimumSize = control.Size
            service.DropDownControl(control)
            Return control.Exponents
        End Using
    End Function
End Class
End Namespace
