' Previews one defined-variable expression in a dialog by drawing it onto a white bitmap the size
' of the picture box. Callers set MyExpression, and optionally DefinedVariableInstructions, before
' showing the form. The load handler copies the trimmed instructions into the label and then
' draws.
#Region "  Imported Namespaces  "
#End Region

Namespace Algebra
Public Class FormDefinedVariableExpressionPreview
    Public Property MyExpression As EquationsDefinedVariableExpression
        '************************************************************************************************
        ' Gets or sets the expression to draw
        '************************************************************************************************

    Public Property DefinedVariableInstructions As String = String.Empty

    Public Sub New()
        InitializeComponent()
        ' Takes the family and style of the system message-box font but fixes the size at 9
        ' points.
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New System.Drawing.Font(messageBoxFont.Name, 9, messageBoxFont.Style)
    End Sub
    Private Sub FormExpressionPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Blank or whitespace-only instructions leave the label's designer text as it is.
        If Me.DefinedVariableInstructions.Trim <> String.Empty Then
            Me.LabelInstructions.Text = Me.DefinedVariableInstructions.Trim
        End If
        ' MyExpression must already be set, since DrawExpression calls Draw on it directly.
        Call DrawExpression(_myExpression)
    End Sub
    Private Sub DrawExpression(ByVal expression As EquationsDefinedVariableExpression)
        '************************************************************************************************
        ' Initializes the size of the displayed image
        Dim sizeDPI As Size
        sizeDPI.Width = Me.PictureBox1.Width
        sizeDPI.Height = Me.PictureBox1.Height
        ' Sizing the bitmap from the picture box's current dimensions fits the drawing to the
        ' visible area.
        Me.PictureBox1.Image = New Bitmap(sizeDPI.Width, sizeDPI.Height) ' Create new bitmap
        Using g As Graphics = Graphics.FromImage(Me.PictureBox1.Image)
            g.Clear(Color.White)
            Using myStringFormat As New StringFormat
                expression.Draw(g, 0, 0, 1, myStringFormat, True, False)
            End Using
        End Using
        ' Forces a repaint so the new image shows immediately.
        Me.PictureBox1.Refresh()
    End Sub
End Class
End Namespace
