Imports System.ComponentModel
Imports System.Drawing.Design

Namespace Properties.Editors
''' <summary>
''' Edits a Color property in the color dialog, starting from the current color, and paints a
''' swatch of the color beside its value in the grid. Cancel keeps the old color.
''' </summary>
Public Class EditorColor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Using dialog As New ColorDialog
            dialog.FullOpen = True
            If TypeOf value Is Color Then dialog.Color = DirectCast(value, Color)
            If dialog.ShowDialog() = DialogResult.OK Then Return dialog.Color
        End Using
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Sub PaintValue(e As PaintValueEventArgs)
        If TypeOf e.Value Is Color Then
            Using brush As New SolidBrush(DirectCast(e.Value, Color))
                e.Graphics.FillRectangle(brush, e.Bounds)
            End Using
        End If
    End Sub
End Class
End Namespace
