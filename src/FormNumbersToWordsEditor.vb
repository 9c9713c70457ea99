Imports System.IO

''' <summary>
''' Edits the number words file (the XML that names numbers in words) as text. OK saves the text to
''' the file and makes that file the one the settings use.
''' </summary>
Public Class FormNumbersToWordsEditor

    Private m_filePath As String = String.Empty
    ''' <summary>The file is saved in the encoding it was read in, which its XML declaration names.</summary>
    Private m_encoding As System.Text.Encoding = System.Text.Encoding.UTF8

    Public Sub New()
        InitializeComponent()
        Dim fontSystem As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(fontSystem.Name, fontSystem.Size, fontSystem.Style)
    End Sub

    Private Sub FormNumbersToWordsEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        m_filePath = FileUtilities.AcquireNumberWordsFilePath()
        LabelFile.Text = m_filePath
        If m_filePath = String.Empty Then Return
        Using reader As New StreamReader(m_filePath, True)
            TextBoxWords.Text = reader.ReadToEnd()
            m_encoding = reader.CurrentEncoding
        End Using
    End Sub

    ''' <summary>Chooses the file the text is saved to.</summary>
    Private Sub ButtonSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSaveAs.Click
        ChooseFile()
    End Sub

    Private Function ChooseFile() As Boolean
        Using saveDialog As New SaveFileDialog
            saveDialog.Filter = "Number words (*.xml)|*.xml"
            saveDialog.DefaultExt = ".xml"
            saveDialog.InitialDirectory = FileUtilities.AcquireNumberWordsFolder()
            If saveDialog.ShowDialog(Me) <> DialogResult.OK Then Return False
            m_filePath = saveDialog.FileName
            LabelFile.Text = m_filePath
        End Using
        Return True
    End Function

    ''' <summary>The text must be well-formed XML before it is saved.</summary>
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            Dim check As New Xml.XmlDocument
            check.XmlResolver = Nothing
            check.LoadXml(TextBoxWords.Text)
        Catch ex As Xml.XmlException
            Utilities.ShowWarningMessage("The number words are not valid XML. Reason: " & ex.Message)
            Return
        End Try
        If m_filePath = String.Empty AndAlso Not ChooseFile() Then Return
        Try
            File.WriteAllText(m_filePath, TextBoxWords.Text, m_encoding)
        Catch ex As IOException
            Utilities.ShowWarningMessage("The number words could not be saved. Reason: " & ex.Message)
            Return
        Catch ex As UnauthorizedAccessException
            Utilities.ShowWarningMessage("The number words could not be saved. Reason: " & ex.Message)
            Return
        End Try
        FormWorkspace.AppSettings.MyFilePaths.NumberWordsFilePath = m_filePath
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
