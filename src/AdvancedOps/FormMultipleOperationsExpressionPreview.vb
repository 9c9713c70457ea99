Namespace AdvancedOps
Public Class FormMultipleOperationsExpressionPreview
    Inherits Form

    Private _myExpression As MultipleOperationsExpression

#Region "Properties"

    Public Property MyExpression As MultipleOperationsExpression
        Get
            Return _myExpression
        End Get
        Set(value As MultipleOperationsExpression)
            _myExpression = value
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the system message-box typeface and style but fixes the size at 9 points.
        Font = New Font(messageBoxFont.Name, 9, messageBoxFont.Style)

    End Sub

    Private Sub FormExpressionPreview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' MyExpression must be set before the form is shown, because drawing happens only once, on
        ' load.
        DrawExpression(_myExpression)

    End Sub

    Private Sub DrawExpression(expression As MultipleOperationsExpression)

        ' The bitmap matches the picture box's current size, so anything laid out beyond it is cut
        ' off.
        Dim newImageSize As New Size
        newImageSize.Width = Me.PictureBox1.Width
        newImageSize.Height = Me.PictureBox1.Height

        'Create the bitmap for the image
        Me.PictureBox1.Image = New Bitmap(newImageSize.Width, newImageSize.Height)

        'Load graphics "g" with the bitmap as the reference
        Dim g As Graphics = Graphics.FromImage(Me.PictureBox1.Image)

        'Set the background color to white since printers have difficulty with transparency
        g.Clear(Color.White)

        'Draw the expression
        Dim myStringFormat As New StringFormat()
        ' Drawn from the origin at zoom 1 with the answer key on, so the preview also shows the
        ' solution.
        expression.Draw(g, 0, 0, 1.0F, myStringFormat, True, False)
        myStringFormat.Dispose()
        g.Dispose()

        PictureBox1.Refresh()

    End Sub

End Class
End Namespace
