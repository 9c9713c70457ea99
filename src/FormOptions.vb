' An options dialog that copies the shared settings in FormWorkspace.AppSettings into its controls
' on Load, lets the user change them, and writes them back only when OK is clicked. Combo box
' positions are stored directly as integer settings, so the order in which items are added must
' match the index cases in the preview handlers and the values passed to FormWorkspace. Folder and
' file paths typed or browsed here are written back only if they are non-blank and exist on disk;
' otherwise the previous setting is kept. The reset check boxes act during OK by deleting XML
' files from the application data folder.
Imports System.IO
Imports System.ComponentModel

Public Class FormOptions


    Sub New()
        InitializeComponent()
        ' Keeps the system dialog font family and style but fixes the size at 9 points, so the
        ' layout does not grow with the user's message box font size.
        Dim systemFont As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(systemFont.Name, 9.0!, systemFont.Style)
    End Sub


    Private Sub FormOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Codes 0, 1 and 2 map to the three radio buttons; any other stored value leaves all three
        ' unchecked.
        Select Case FormWorkspace.AppSettings.HorizontalDivisionFormat
            Case 0 : RadioButtonObelus.Checked = True
            Case 1 : RadioButtonColon.Checked = True
            Case 2 : RadioButtonSlash.Checked = True
        End Select
        ' Any value other than Standard selects the Spanish option, so the pair always has exactly
        ' one button checked.
        If FormWorkspace.AppSettings.VerticalDivisionFormat = Enumerations.VerticalDivisionEnum.Standard Then
            RadioButtonStandard.Checked = True
        Else
            RadioButtonSpanish.Checked = True
        End If
        TextBoxMultiplicationOf.Text = FormWorkspace.AppSettings.MultiplicationOfFormat
        CheckBoxDigitGrouping.Checked = FormWorkspace.AppSettings.DigitGrouping

        ' The item position is the stored BackupInterval value, so "10 Minutes" is index 2. A
        ' stored value outside 0 to 3 makes setting SelectedIndex throw
        ' ArgumentOutOfRangeException.
        ComboBoxBackupInterval.Items.Add("No Reminder")
        ComboBoxBackupInterval.Items.Add("5 Minutes")
        ComboBoxBackupInterval.Items.Add("10 Minutes")
        ComboBoxBackupInterval.Items.Add("15 Minutes")
        ComboBoxBackupInterval.SelectedIndex = FormWorkspace.AppSettings.BackupInterval

        ' Setting SelectedIndex below raises SelectedIndexChanged, which draws the preview image
        ' at load. Item order must match the cases in ComboBoxBackground_SelectedIndexChanged, for
        ' example index 9 is Lunchbox.
        ComboBoxBackground.Items.Add("No Background")
        ComboBoxBackground.Items.Add("Calligraphy 1")
        ComboBoxBackground.Items.Add("Calligraphy 2")
        ComboBoxBackground.Items.Add("Circles and Stripes")
        ComboBoxBackground.Items.Add("Circuit")
        ComboBoxBackground.Items.Add("Clouds")
        ComboBoxBackground.Items.Add("Doodle Circles")
        ComboBoxBackground.Items.Add("Doodle Diamonds")
        ComboBoxBackground.Items.Add("Geometry")
        ComboBoxBackground.Items.Add("Lunchbox")
        ComboBoxBackground.Items.Add("School Supplies")
        ComboBoxBackground.Items.Add("Spring")
        ComboBoxBackground.Items.Add("Stars")
        ComboBoxBackground.Items.Add("Straws")
        ComboBoxBackground.Items.Add("Tree Rings")
        ComboBoxBackground.Items.Add("Underwater")
        ComboBoxBackground.SelectedIndex = FormWorkspace.AppSettings.SelectedBackground

        ' As with the background list, the index order must match
        ' ComboBoxTheme_SelectedIndexChanged, and setting SelectedIndex paints the theme preview
        ' panels immediately.
        ComboBoxTheme.Items.Add("White")
        ComboBoxTheme.Items.Add("Light Gray")
        ComboBoxTheme.Items.Add("Dark Gray")
        ComboBoxTheme.Items.Add("Antique")
        ComboBoxTheme.Items.Add("Creamsicle")
        ComboBoxTheme.Items.Add("Provence")
        ComboBoxTheme.Items.Add("Olive")
        ComboBoxTheme.Items.Add("Mint")
        ComboBoxTheme.Items.Add("Rhubarb")
        ComboBoxTheme.SelectedIndex = FormWorkspace.AppSettings.SelectedTheme

        CheckBoxAutoCheck.Checked = FormWorkspace.AppSettings.AutoSpellchecker
        LoadDictionaries()

        ' Each path box also gets a tooltip with its full text so long paths stay readable when
        ' the box is too narrow.
        TextBoxDocuments.Text = FileUtilities.AcquireDocumentsDirectory
        ToolTip1.SetToolTip(TextBoxDocuments, TextBoxDocuments.Text)
        TextBoxClipart.Text = FileUtilities.AcquireClipartFolder
        ToolTip1.SetToolTip(TextBoxClipart, TextBoxClipart.Text)
        TextBoxTemplates.Text = FileUtilities.AcquireTemplatesFolder
        ToolTip1.SetToolTip(TextBoxTemplates, TextBoxTemplates.Text)
        TextBoxEpigraphs.Text = FileUtilities.AcquireEpigraphsFolder
        ToolTip1.SetToolTip(TextBoxEpigraphs, TextBoxEpigraphs.Text)
        TextBoxCurrency.Text = FileUtilities.AcquireCurrencyCollectionsFolder
        ToolTip1.SetToolTip(TextBoxCurrency, TextBoxCurrency.Text)
        TextBoxNumberWords.Text = FileUtilities.AcquireNumberWordsFolder
        ToolTip1.SetToolTip(TextBoxNumberWords, TextBoxNumberWords.Text)
        TextBoxSmallImages.Text = FileUtilities.AcquireSmallImageCollectionsFolder
        ToolTip1.SetToolTip(TextBoxSmallImages, TextBoxSmallImages.Text)
        TextBoxNumberWordsFile.Text = FileUtilities.AcquireNumberWordsFilePath
        ToolTip1.SetToolTip(TextBoxNumberWordsFile, TextBoxNumberWordsFile.Text)
    End Sub

    ''' <summary>
    ''' Cancelling stops the form from entering the question-mark help mode and opens the options
    ''' help page directly instead.
    ''' </summary>
    Private Sub FormOptions_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        e.Cancel = True
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "ProgramOptions.htm")
    End Sub

    ''' <summary>
    ''' Handles F1 and opens the same help topic as the title bar help button.
    ''' </summary>
    Private Sub FormOptions_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, "ProgramOptions.htm")
    End Sub

    ''' <summary>
    ''' Binds the combo box to the list of installed dictionaries. The saved name is applied only
    ''' when IsValidDictionary accepts it; otherwise the binding's default selection stays, and that
    ''' shown name is what OK saves.
    ''' </summary>
    Sub LoadDictionaries()

        Dim dictionaryList As ArrayList = SpellingUtilities.GetAvailableSpellCheckDictionaries()
        ComboBoxDictionaries.DataSource = dictionaryList
        If SpellingUtilities.IsValidDictionary(FormWorkspace.AppSettings.SpellingDictionaryName) Then
            ComboBoxDictionaries.Text = FormWorkspace.AppSettings.SpellingDictionaryName
        End If
    End Sub

    ''' <summary>
    ''' Set to True only when the number words editor closes with OK; ButtonOk_Click reads it to
    ''' decide whether the active number word set must be processed again. It lasts for this form
    ''' instance only.
    ''' </summary>
    Private m_numberWordsEdited As Boolean

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Try
            ' The wait cursor is restored in Finally, so it is reset even if a reset step or file
            ' check throws.
            Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Select Case True runs the first case whose Checked value equals True. If Colon is
            ' checked, the Obelus case compares False, the Colon case matches, and the format
            ' becomes 1. With none checked, the stored format is left unchanged.
            Dim selection As Boolean = True
            Select Case selection

                Case RadioButtonObelus.Checked : FormWorkspace.AppSettings.HorizontalDivisionFormat = 0
                Case RadioButtonColon.Checked : FormWorkspace.AppSettings.HorizontalDivisionFormat = 1
                Case RadioButtonSlash.Checked : FormWorkspace.AppSettings.HorizontalDivisionFormat = 2
            End Select
            If RadioButtonStandard.Checked Then
                FormWorkspace.AppSettings.VerticalDivisionFormat = Enumerations.VerticalDivisionEnum.Standard
            Else
                FormWorkspace.AppSettings.VerticalDivisionFormat = Enumerations.VerticalDivisionEnum.Spanish
            End If
            FormWorkspace.AppSettings.MultiplicationOfFormat = TextBoxMultiplicationOf.Text
            FormWorkspace.AppSettings.DigitGrouping = CheckBoxDigitGrouping.Checked

            ' These reset steps run before the remaining settings are assigned. The later
            ' assignments still change AppSettings in memory. Whether they reach disk depends on
            ' FormWorkspace.BlockSaveAppSettings, which ResetApplication sets.
            If CheckBoxResetApplication.Checked Then
                ResetApplication()
            End If
            If CheckBoxResetExerciseSets.Checked Then
                ResetExerciseSets()
            End If

            ' The index is both stored and pushed to FormWorkspace at once, so the reminder
            ' interval takes effect without reloading settings.
            FormWorkspace.AppSettings.BackupInterval = ComboBoxBackupInterval.SelectedIndex
            FormWorkspace.SetSaveReminderInterval(ComboBoxBackupInterval.SelectedIndex)
            FormWorkspace.AppSettings.AutoSpellchecker = CheckBoxAutoCheck.Checked
            ' The dictionary name is saved as displayed, without the IsValidDictionary check that
            ' LoadDictionaries applies.
            FormWorkspace.AppSettings.SpellingDictionaryName = ComboBoxDictionaries.Text

            ' Each folder follows the same rule: blank text, whitespace-only text or a folder that
            ' does not exist is ignored and the old setting kept. The existence check and the
            ' stored value use the untrimmed text.
            If TextBoxDocuments.Text.Trim <> String.Empty Then
                If Directory.Exists(TextBoxDocuments.Text) Then
                    FormWorkspace.AppSettings.MyDefaultFolders.Documents = TextBoxDocuments.Text
                End If
            End If
            If TextBoxTemplates.Text.Trim <> String.Empty Then
                If Directory.Exists(TextBoxTemplates.Text) Then
                    FormWorkspace.AppSettings.MyDefaultFolders.Templates = TextBoxTemplates.Text
                End If
            End If
            If TextBoxEpigraphs.Text.Trim <> String.Empty Then
                If Directory.Exists(TextBoxEpigraphs.Text) Then
                    FormWorkspace.AppSettings.MyDefaultFolders.Epigraphs = TextBoxEpigraphs.Text
                End If
            End If
            If TextBoxCurrency.Text.Trim <> String.Empty Then
                If Directory.Exists(TextBoxCurrency.Text) Then
                    FormWorkspace.AppSettings.MyDefaultFolders.Currency = TextBoxCurrency.Text
                End If
            End If
            If TextBoxClipart.Text.Trim <> String.Empty Then
                If Directory.Exists(TextBoxClipart.Text) Then
                    FormWorkspace.AppSettings.MyDefaultFolders.Clipart = TextBoxClipart.Text
                End If
            End If
            If TextBoxNumberWords.Text.Trim <> String.Empty Then
                If Directory.Exists(TextBoxNumberWords.Text) Then
                    FormWorkspace.AppSettings.MyDefaultFolders.NumberWords = TextBoxNumberWords.Text
                End If
            End If
            If TextBoxSmallImages.Text.Trim <> String.Empty Then
                If Directory.Exists(TextBoxSmallImages.Text) Then
                    FormWorkspace.AppSettings.MyDefaultFolders.SmallImages = TextBoxSmallImages.Text
                End If
            End If

            ' Indices are stored as they are. SelectedIndex is -1 only if nothing is selected,
            ' which Load avoids by always setting an index.
            FormWorkspace.AppSettings.SelectedBackground = ComboBoxBackground.SelectedIndex
            FormWorkspace.AppSettings.SelectedTheme = ComboBoxTheme.SelectedIndex

            ' The path is written only when it exists and differs from the current setting.
            ' Reprocessing depends only on the edit flag, so edits saved to the same file are
            ' still picked up even when the path is unchanged.
            If TextBoxNumberWordsFile.Text.Trim <> String.Empty Then
                If File.Exists(TextBoxNumberWordsFile.Text) Then
                    If TextBoxNumberWordsFile.Text <> FormWorkspace.AppSettings.MyFilePaths.NumberWordsFilePath Then
                        FormWorkspace.AppSettings.MyFilePaths.NumberWordsFilePath = TextBoxNumberWordsFile.Text
                    End If
                    If m_numberWordsEdited Then
                        NumberWordsUtilities.ProcessCurrentlyActiveNumberWordSet()
                    End If
                End If
            End If

        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds the path as the application data folder plus \appsettings.xml and deletes that file
    ''' only if present. It then sets BlockSaveAppSettings in FormWorkspace.
    ''' </summary>
    Private Shared Sub ResetApplication()
        Dim strAppPath As String = String.Empty
        Dim strAppDataPath As String = String.Empty
        strAppDataPath = FileUtilities.AcquireApplicationDataPath
        strAppPath = strAppDataPath & "\appsettings.xml"

        If System.IO.File.Exists(strAppPath) Then
            System.IO.File.Delete(strAppPath)
        End If
        FormWorkspace.BlockSaveAppSettings = True
    End Sub

    ''' <summary>
    ''' Deletes every file in the application data folder whose extension is exactly ".xml", except
    ''' appsettings.xml, so the settings file survives this reset. Both string comparisons are
    ''' case-sensitive, so a file ending in ".XML" is kept.
    ''' </summary>
    Private Shared Sub ResetExerciseSets()
        Dim di As DirectoryInfo = New DirectoryInfo(FileUtilities.AcquireApplicationDataPath)
        Dim fiArr() As FileInfo
        ' If the folder cannot be listed because of a null path, a security restriction or a
        ' missing directory, the method returns without deleting anything. Other exceptions
        ' propagate to ButtonOk_Click, where Finally still restores the cursor.
        Try
            fiArr = di.GetFiles
        Catch argex As ArgumentNullException
            Exit Sub
        Catch secex As System.Security.SecurityException
            Exit Sub
        Catch dexnf As System.IO.DirectoryNotFoundException
            Exit Sub
        End Try

        Dim Fri As FileInfo
        For Each Fri In fiArr
            If Fri.Extension = ".xml" And Fri.Name <> "appsettings.xml" Then
                Fri.Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' The browser starts at the current text. On Cancel nothing changes. A chosen folder only
    ''' updates the text box and tooltip; it reaches AppSettings when OK passes the existence check.
    ''' </summary>
    Private Sub ButtonDocuments_Click(sender As Object, e As EventArgs) Handles ButtonDocuments.Click
        Using FOD As New FolderBrowserDialog
            FOD.SelectedPath = TextBoxDocuments.Text
            If FOD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBoxDocuments.Text = FOD.SelectedPath
                ToolTip1.SetToolTip(TextBoxDocuments, TextBoxDocuments.Text)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same browse pattern as the documents folder, applied to the clip art path box.
    ''' </summary>
    Private Sub ButtonClipart_Click(sender As Object, e As EventArgs) Handles ButtonClipart.Click
        Using FOD As New FolderBrowserDialog
            FOD.SelectedPath = TextBoxClipart.Text
            If FOD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBoxClipart.Text = FOD.SelectedPath
                ToolTip1.SetToolTip(TextBoxClipart, TextBoxClipart.Text)
            End If
        End Using
    End Sub

    Private Sub ButtonTemplates_Click(sender As Object, e As EventArgs) Handles ButtonTemplates.Click
        Using FOD As New FolderBrowserDialog
            FOD.SelectedPath = TextBoxTemplates.Text
            If FOD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBoxTemplates.Text = FOD.SelectedPath
                ToolTip1.SetToolTip(TextBoxTemplates, TextBoxTemplates.Text)
            End If
        End Using
    End Sub

    Private Sub ButtonEpigraphs_Click(sender As Object, e As EventArgs) Handles ButtonEpigraphs.Click
        Using FOD As New FolderBrowserDialog
            FOD.SelectedPath = TextBoxEpigraphs.Text
            If FOD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBoxEpigraphs.Text = FOD.SelectedPath
                ToolTip1.SetToolTip(TextBoxEpigraphs, TextBoxEpigraphs.Text)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Changing this folder does not set m_numberWordsEdited. Only the editor button triggers
    ''' reprocessing on OK.
    ''' </summary>
    Private Sub ButtonNumberWords_Click(sender As Object, e As EventArgs) Handles ButtonNumberWords.Click
        Using FOD As New FolderBrowserDialog
            FOD.SelectedPath = TextBoxNumberWords.Text
            If FOD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBoxNumberWords.Text = FOD.SelectedPath
                ToolTip1.SetToolTip(TextBoxNumberWords, TextBoxNumberWords.Text)
            End If
        End Using
    End Sub

    Private Sub ButtonSmallImages_Click(sender As Object, e As EventArgs) Handles ButtonSmallImages.Click
        Using FOD As New FolderBrowserDialog
            FOD.SelectedPath = TextBoxSmallImages.Text
            If FOD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBoxSmallImages.Text = FOD.SelectedPath
                ToolTip1.SetToolTip(TextBoxSmallImages, TextBoxSmallImages.Text)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' After FileUtilities refreshes the epigraphs folder, its path is read back into the box, so
    ''' OK stores whatever AcquireEpigraphsFolder now returns. The same refresh-then-reread sequence
    ''' is used by the currency, number words and small images reset buttons below.
    ''' </summary>
    Private Sub ButtonReplaceEpigraphs_Click(sender As Object, e As EventArgs) Handles ButtonReplaceEpigraphs.Click
        FileUtilities.RefreshEpigraphsFolder()
        TextBoxEpigraphs.Text = FileUtilities.AcquireEpigraphsFolder()
    End Sub

    Private Sub ButtonResetCurrency_Click(sender As Object, e As EventArgs) Handles ButtonResetCurrency.Click
        FileUtilities.RefreshCurrencyCollectionsFolder()
        TextBoxCurrency.Text = FileUtilities.AcquireCurrencyCollectionsFolder()
    End Sub

    Private Sub ButtonResetNumberWords_Click(sender As Object, e As EventArgs) Handles ButtonResetNumberWords.Click
        FileUtilities.RefreshNumberWordsFolder()
        TextBoxNumberWords.Text = FileUtilities.AcquireNumberWordsFolder()
    End Sub

    Private Sub ButtonResetSmallImages_Click(sender As Object, e As EventArgs) Handles ButtonResetSmallImages.Click
        FileUtilities.RefreshSmallImageCollectionsFolder()
        TextBoxSmallImages.Text = FileUtilities.AcquireSmallImageCollectionsFolder()

    End Sub

    ''' <summary>
    ''' Index 0 clears the preview. Indices 1 to 15 follow the order of the items added in Load.
    ''' Case Else covers -1 and any other index and shows the School Supplies image, the same one as
    ''' index 10.
    ''' </summary>
    Private Sub ComboBoxBackground_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxBackground.SelectedIndexChanged
        Select Case ComboBoxBackground.SelectedIndex
            Case 0 : PictureBoxBackgroundPreview.Image = Nothing
            Case 1 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonCalligraphy1
            Case 2 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonCalligraphy2
            Case 3 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonCircleAndStripes
            Case 4 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonCircuit
            Case 5 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonClouds
            Case 6 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonDoodleCircles
            Case 7 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonDoodleDiamonds
            Case 8 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonGeometry
            Case 9 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonLunchBox
            Case 10 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonSchoolStuff
            Case 11 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonSpring
            Case 12 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonStars
            Case 13 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonStraws
            Case 14 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonTreeRings
            Case 15 : PictureBoxBackgroundPreview.Image = My.Resources.RibbonUnderwater
            Case Else : PictureBoxBackgroundPreview.Image = My.Resources.RibbonSchoolStuff
        End Select
    End Sub

    ''' <summary>
    ''' The first panel shows the theme's page color and the second its accent color. For example,
    ''' index 2 (Dark Gray) gives (160, 160, 160) with black. Case Else repeats the White theme's
    ''' colors for -1 or unknown indices.
    ''' </summary>
    Private Sub ComboBoxTheme_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxTheme.SelectedIndexChanged
        Select Case ComboBoxTheme.SelectedIndex
            Case 0
                PanelThemePreview1.Style.BackColor1.Color = Color.White
                PanelThemePreview2.Style.BackColor1.Color = Color.FromArgb(43, 87, 154)
            Case 1
                PanelThemePreview1.Style.BackColor1.Color = Color.FromArgb(235, 235, 235)
                PanelThemePreview2.Style.BackColor1.Color = Color.FromArgb(43, 87, 154)
            Case 2
                PanelThemePreview1.Style.BackColor1.Color = Color.FromArgb(160, 160, 160)
                PanelThemePreview2.Style.BackColor1.Color = Color.FromArgb(0, 0, 0)
            Case 3
                PanelThemePreview1.Style.BackColor1.Color = Color.FloralWhite
                PanelThemePreview2.Style.BackColor1.Color = Color.FromArgb(106, 76, 61)
            Case 4
                PanelThemePreview1.Style.BackColor1.Color = Color.White
                PanelThemePreview2.Style.BackColor1.Color = Color.FromArgb(211, 115, 11)
            Case 5
                PanelThemePreview1.Style.BackColor1.Color = Color.FromArgb(240, 236, 246)
                PanelThemePreview2.Style.BackColor1.Color = Color.FromArgb(86, 36, 128)
            Case 6
                PanelThemePreview1.Style.BackColor1.Color = Color.FromArgb(242, 240, 230)
                PanelThemePreview2.Style.BackColor1.Color = Color.FromArgb(110, 99, 48)
            Case 7
                PanelThemePreview1.Style.BackColor1.Color = Color.White
                PanelThemePreview2.Style.BackColor1.Color = Color.FromArgb(25, 143, 125)
            Case 8
                PanelThemePreview1.Style.BackColor1.Color = Color.White
                PanelThemePreview2.Style.BackColor1.Color = Color.FromArgb(164, 55, 58)
            Case Else
                PanelThemePreview1.Style.BackColor1.Color = Color.White
                PanelThemePreview2.Style.BackColor1.Color = Color.FromArgb(43, 87, 154)
        End Select
    End Sub

    ''' <summary>
    ''' The editor is modal and disposed by Using. On OK, the path is re-read from AppSettings
    ''' rather than kept from the text box, so a file path saved by the editor shows here. Setting
    ''' the flag makes ButtonOk_Click reprocess the active number word set.
    ''' </summary>
    Private Sub ButtonNumberWordsEdit_Click(sender As Object, e As EventArgs) Handles ButtonNumberWordsEdit.Click
        Using numberWordEditor As New FormNumbersToWordsEditor
            Dim dr As DialogResult = numberWordEditor.ShowDialog
            If dr = Windows.Forms.DialogResult.OK Then
                TextBoxNumberWordsFile.Text = FormWorkspace.AppSettings.MyFilePaths.NumberWordsFilePath
                ToolTip1.SetToolTip(TextBoxNumberWordsFile, TextBoxNumberWordsFile.Text)
                m_numberWordsEdited = True
            End If
        End Using
    End Sub

End Class
