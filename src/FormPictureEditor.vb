Imports System.IO

''' <summary>
''' Edits a picture: another picture can be opened from a file, and the picture can be rotated and
''' flipped. OriginalImage is the picture to start from; after OK ModifiedOriginalImage holds the
''' result and ImageFileName the file it came from.
''' </summary>
Public Class FormPictureEditor

    Public Property OriginalImage As Image

    Public Property ModifiedOriginalImage As Image

    Public Property ImageFileName As String = String.Empty

    Public Sub New()
        InitializeComponent()
        Dim fontSystem As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(fontSystem.Name, fontSystem.Size, fontSystem.Style)
    End Sub

    Private Sub FormPictureEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If OriginalImage IsNot Nothing Then ModifiedOriginalImage = CType(OriginalImage.Clone, Image)
        ShowPicture()
    End Sub

    Private Sub ShowPicture()
        PictureBoxPreview.Image = ModifiedOriginalImage
        ButtonRotate.Enabled = ModifiedOriginalImage IsNot Nothing
        ButtonFlip.Enabled = ModifiedOriginalImage IsNot Nothing
    End Sub

    ''' <summary>A file that is not a picture leaves the current picture in place.</summary>
    Private Sub ButtonOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOpen.Click
        Using openDialog As New OpenFileDialog
            openDialog.Filter = "Pictures (*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf;*.emf)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff;*.wmf;*.emf|All files (*.*)|*.*"
            If ImageFileName <> String.Empty AndAlso File.Exists(ImageFileName) Then openDialog.InitialDirectory = Path.GetDirectoryName(ImageFileName)
            If openDialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                ' The file is read into memory so it is not kept locked while the picture is used.
                Using stream As New MemoryStream(File.ReadAllBytes(openDialog.FileName))
                    ModifiedOriginalImage = New Bitmap(Image.FromStream(stream))
                End Using
                ImageFileName = openDialog.FileName
            Catch ex As ArgumentException
                Utilities.ShowWarningMessage("The file is not a picture that can be opened.")
            Catch ex As IOException
                Utilities.ShowWarningMessage("The picture could not be opened. Reason: " & ex.Message)
            End Try
        End Using
        ShowPicture()
    End Sub

    Private Sub ButtonRotate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonRotate.Click
        ModifiedOriginalImage.RotateFlip(RotateFlipType.Rotate90FlipNone)
        ShowPicture()
    End Sub

    Private Sub ButtonFlip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonFlip.Click
        ModifiedOriginalImage.RotateFlip(RotateFlipType.RotateNoneFlipX)
        ShowPicture()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
