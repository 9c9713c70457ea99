Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Edits the page background: a picture shown faded behind the page (Opacity percent), on every
''' page or the first only, stretched over the printable area, the area between header and footer,
''' or the whole page. Works on MyBackgroundProperties, which the caller reads back after OK.
''' </summary>
Public Class FormBackground

    ''' <summary>
    ''' Load shows this object's values, and the caller reads it back after OK. The picture and its
    ''' fading are written to it as soon as they change. The check boxes, stretch and opacity are
    ''' written only on OK.
    ''' </summary>
    Public Property MyBackgroundProperties As New BackgroundProperties

    ''' <summary>
    ''' True while Load fills the controls, so that setting the opacity box does not write back to
    ''' Opacity or fade the picture again.
    ''' </summary>
    Private m_blockEvents As Boolean

    Public Sub New()
        InitializeComponent()
        Dim fontSystem As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(fontSystem.Name, fontSystem.Size, fontSystem.Style)
        ' The entries follow BackgroundProperties.Stretch: 1, 2 and 3.
        ComboBoxStretch.Items.AddRange(New Object() {"Printable area", "Between header and footer", "Whole page"})
    End Sub

    Private Sub FormBackground_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        m_blockEvents = True
        CheckBoxVisible.Checked = MyBackgroundProperties.Visible
        CheckBoxFirstPageOnly.Checked = MyBackgroundProperties.FirstPageOnly
        ' Stretch is clamped to 1..3 and then made zero-based. A stored 0 selects index 0, and a
        ' stored 5 selects index 2.
        ComboBoxStretch.SelectedIndex = Math.Min(Math.Max(MyBackgroundProperties.Stretch, 1), 3) - 1
        ' A stored 0 shows as 1, and 150 shows as 100.
        NumericUpDownOpacity.Value = Math.Min(Math.Max(MyBackgroundProperties.Opacity, 1), 100)
        m_blockEvents = False
        ' This shows the faded picture as it was stored; it is not faded again until the picture
        ' or the opacity changes.
        ShowPicture()
    End Sub

    Private Sub ShowPicture()
        PictureBoxBackground.Image = MyBackgroundProperties.MyBackgroundImage
        ' Clear can be used only while there is an original picture.
        ButtonClear.Enabled = MyBackgroundProperties.OriginalImage IsNot Nothing
    End Sub

    Private Sub ButtonBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonBrowse.Click
        Using openDialog As New OpenFileDialog
            openDialog.Filter = "Pictures (*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff|All files (*.*)|*.*"
            If openDialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Try
                ' The file is read into memory so it is not kept locked. The picture is copied
                ' into a new Bitmap so it still works after the stream is closed.
                Using stream As New MemoryStream(File.ReadAllBytes(openDialog.FileName))
                    MyBackgroundProperties.OriginalImage = New Bitmap(Image.FromStream(stream))
                End Using
            Catch ex As ArgumentException
                Utilities.ShowWarningMessage("The file is not a picture that can be opened.")
                Return
            Catch ex As IOException
                Utilities.ShowWarningMessage("The picture could not be opened. Reason: " & ex.Message)
                Return
            End Try
        End Using
        ' This fades the new picture at the current Opacity.
        ApplyOpacity()
    End Sub

    Private Sub ButtonClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonClear.Click
        MyBackgroundProperties.OriginalImage = Nothing
        ' Both pictures are cleared together, so no faded copy of the old picture stays behind.
        MyBackgroundProperties.MyBackgroundImage = Nothing
        ShowPicture()
    End Sub

    Private Sub NumericUpDownOpacity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDownOpacity.ValueChanged
        If m_blockEvents Then Return
        ' Opacity is stored before ApplyOpacity runs, because ApplyOpacity reads it from there.
        MyBackgroundProperties.Opacity = CInt(NumericUpDownOpacity.Value)
        ApplyOpacity()
    End Sub

    ''' <summary>The drawn picture is the original drawn over white at Opacity percent.</summary>
    Private Sub ApplyOpacity()
        Dim original As Image = MyBackgroundProperties.OriginalImage
        If original Is Nothing Then
            MyBackgroundProperties.MyBackgroundImage = Nothing
        Else
            Dim faded As New Bitmap(original.Width, original.Height)
            Using graphics As Graphics = Graphics.FromImage(faded)
                graphics.Clear(Color.White)
                Dim matrix As New ColorMatrix()
                ' Matrix33 scales each pixel's alpha. At Opacity 40 an opaque black pixel drawn
                ' over white becomes 0·0.4 + 255·0.6 = 153 in each channel, which is light gray.
                matrix.Matrix33 = CSng(MyBackgroundProperties.Opacity / 100)
                Using attributes As New ImageAttributes()
                    attributes.SetColorMatrix(matrix)
                    graphics.DrawImage(original, New Rectangle(0, 0, original.Width, original.Height), 0, 0, original.Width, original.Height, GraphicsUnit.Pixel, attributes)
                End Using
            End Using
            MyBackgroundProperties.MyBackgroundImage = faded
        End If
        ShowPicture()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        MyBackgroundProperties.Visible = CheckBoxVisible.Checked
        MyBackgroundProperties.FirstPageOnly = CheckBoxFirstPageOnly.Checked
        ' Index 0..2 is stored as Stretch 1..3.
        MyBackgroundProperties.Stretch = ComboBoxStretch.SelectedIndex + 1
        MyBackgroundProperties.Opacity = CInt(NumericUpDownOpacity.Value)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
