Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Properties.Editors
''' <summary>
''' Base of the editors whose property holds a pipe list of choices, such as Decimals "0|2" or
''' Denominators "3|4|5|6|8". The activities pick one entry of the list at random for each
''' exercise. The editor drops down an EditorListControl with the choices of the derived class
''' and returns the edited list.
''' </summary>
Public MustInherit Class EditorList
    Inherits UITypeEditor

    ''' <summary>
    ''' The choices in the order they are listed and written back.
    ''' </summary>
    Protected MustOverride ReadOnly Property Choices() As String()

    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Dim service As IWindowsFormsEditorService = Nothing
        If provider IsNot Nothing Then service = TryCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If service Is Nothing Then Return value
        Using control As New EditorListControl
            control.EditorService = service
            control.Values = CStr(value)
            control.Setup(Me.Choices)
            service.DropDownControl(control)
            Return control.Values
        End Using
    End Function

    ''' <summary>
    ''' The whole numbers from low to high as text.
    ''' </summary>
    Protected Shared Function Range(ByVal low As Integer, ByVal high As Integer) As String()
        Dim list As New List(Of String)
        For i As Integer = low To high
            list.Add(CStr(i))
        Next
        Return list.ToArray()
    End Function
End Class
End Namespace
