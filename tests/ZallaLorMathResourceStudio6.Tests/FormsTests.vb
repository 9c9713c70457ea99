Imports System.Drawing
Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6

''' <summary>The program's dialogs, opened without ShowDialog and read back as a person sees them.</summary>
Public Class FormsTests

    Private Shared Function HasInk(picture As Image) As Boolean
        Dim bitmap As Bitmap = CType(picture, Bitmap)
        For x As Integer = 0 To bitmap.Width - 1
            For y As Integer = 0 To bitmap.Height - 1
                If bitmap.GetPixel(x, y).GetBrightness() < 0.5F Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Public Sub TheFooterDialogPreviewsTheFooterText()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Using dialog As New FormHeaderFooter
                dialog.LoadFooter(New FooterProperties, String.Empty, "Document1")
                dialog.Show()
                Application.DoEvents()
                Assert.True(HasInk(CType(dialog.Controls.Find("PictureBox1", True)(0), PictureBox).Image))
                dialog.Close()
            End Using
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' What Global Font and Global Color hand to each element: the exercises, instructions and
    ''' answer bank of an activity take the new font and color, not only its numbering.
    ''' </summary>
    <Fact>
    Public Sub GlobalFontAndColorReachTheActivitysExercisesInstructionsAndAnswerBank()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim activity As DocData.ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, "Quick Facts")
            Dim bigFont As New Font("DejaVu Sans", 20)
            activity.ApplyFontChange(Enumerations.FontChangeEnumeration.Exercises, bigFont)
            activity.ApplyFontChange(Enumerations.FontChangeEnumeration.Instructions, bigFont)
            activity.ApplyFontChange(Enumerations.FontChangeEnumeration.AnswerBanks, bigFont)
            activity.ApplyColorChange(Enumerations.ColorChangeEnumeration.Exercises, Color.Blue)
            Assert.Equal(20.0F, activity.Appearance.MyFont.Size)
            Assert.Equal(20.0F, activity.Instructions.MyFont.Size)
            Assert.Equal(20.0F, activity.AnswerBank.MyFont.Size)
            Assert.Equal(Color.Blue, activity.Appearance.MyColor)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>The About box shows the program's version (read from the assembly, as saved documents do).</summary>
    <Fact>
    Public Sub TheAboutBoxShowsTheVersion()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Using about As New FormAbout
                about.Show()
                Application.DoEvents()
                Assert.Matches("^Version 6\.\d+\.\d+\.\d+$", about.Controls.Find("LabelVersion", True)(0).Text)
                about.Close()
            End Using
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>Rounding Numbers with its Round To selector replaced by a stand-in that says it was opened.</summary>
    Private Class RoundingWithoutDialog
        Inherits RoundingNumbers
        Public Opened As Boolean
        Public Overrides Function EditElement1() As Boolean
            Opened = True
            Return True
        End Function
    End Class

    ''' <summary>The edit button of an activity's row (id 12, such as Round To) opens the activity's own editor.</summary>
    <Fact>
    Public Sub AnActivitysEditButtonOpensItsEditor()
        If FormWorkspace.AppSettings Is Nothing Then FormWorkspace.AppSettings = New MyApplicationSettings
        Dim rounding As New RoundingWithoutDialog
        Assert.True(rounding.EditItem(Enumerations.PropertyIdEnumeration.ButtonEditElement1))
        Assert.True(rounding.Opened)
    End Sub

End Class
