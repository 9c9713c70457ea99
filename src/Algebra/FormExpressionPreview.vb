' Previews a general expression: MyExpression must be assigned before the form is shown, and on
' load it is drawn onto a new white bitmap matching the picture box. The Graphics and StringFormat
' used for drawing are disposed by explicit calls rather than Using blocks.
#Region "  Imported Namespaces  "
#End Region

Namespace Algebra
Public Class FormExpressionPreview
    Public Property MyExpression As EquationsExpression
        '************************************************************************************************
        ' Gets or sets the expression to draw
        '************************************************************************************************
    Public Sub New()
        InitializeComponent()
        ' Uses the message-box font's family and style at a fixed 9 points.
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New System.Drawing.Font(messageBoxFont.Name, 9, messageBoxFont.Style)
    End Sub
    Private Sub FormExpressionPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call DrawExpression(_myExpression)
    End Sub
    Private Sub DrawExpression(ByVal expression As EquationsExpression)
        '************************************************************************************************
        ' Initializes the size of the displayed image
        Dim sizeDPI As Size
        sizeDPI.Width = Me.PictureBox1.Width
        sizeDPI.Height = Me.PictureBox1.Height
        ' Each load creates a fresh bitmap, which replaces any image already in the picture box.
        Me.PictureBox1.Image = New Bitmap(sizeDPI.Width, sizeDPI.Height) ' Create new bitmap
        Dim g As Graphics = Graphics.FromImage(Me.PictureBox1.Image)
        g.Clear(Color.White)
        Dim myStringFormat As New StringFormat
        expression.Draw(g, 0, 0, 1, myStringFormat, True, False)
        myStringFormat.Dispose()
        g.Dispose()
        ' Repaints the box so the drawn bitmap is displayed.
        Me.PictureBox1.Refresh()
    End Sub
End Class
End Namespace
