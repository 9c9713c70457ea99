Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' Each test starts its own workspace with NumberFactsRuleTests.StartWorkspace and disposes it in a
''' Finally block. The tests drive the workspace the way a user would, through menu items, tab
''' selection and named document commands.
''' </summary>
Public Class WorkspaceTests

    <Fact>
    Public Sub ChoosingAnActivityFromTheListPutsItOnThePage()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            ' AddFromMenu returns the element that was added. The menu label "Advanced Addition"
            ' becomes the element name without the space, as the next assertion checks.
            Dim added As Element = ExerciseFamiliesTests.AddFromMenu(workspace, "Advanced Addition")
            Assert.Equal("AdvancedAddition", added.ElementName)
            ' A count above zero shows that adding an activity fills it with items rather than
            ' leaving it empty.
            Assert.True(added.Items.Count > 0)
            ' With no licence the activity is not active in the edition: it prints obscured.
            Assert.False(added.IsActiveActivity)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Startup records "program file" in MyGlobalVariables; once the window shows, the file opens in
    ''' its own tab beside the new document.
    ''' </summary>
    <Fact>
    Public Sub FileNamedOnTheCommandLineOpensWhenTheWindowShows()
        Dim filePath As String = Path.Combine(Path.GetTempPath(), "command-line.mrd")
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            ExerciseFamiliesTests.AddFromMenu(workspace, "Quick Facts")
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            ' With FilePath set, Save already has a target. No timer answers dialogs in this test,
            ' so a Save that asked for a name would block it.
            view.FilePath = filePath
            Assert.True(CBool(DocumentTests.Run(view, "Save")))
            ' The first workspace is disposed before OpenWithFilePath is set, so only the second
            ' start reads the path.
            workspace.Dispose()

            MyGlobalVariables.OpenWithFilePath = filePath
            workspace = NumberFactsRuleTests.StartWorkspace()
            Dim opened As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Assert.Equal(filePath, opened.FilePath)
            ' The element name can only match if the second workspace loaded its contents from the
            ' saved file.
            Assert.Equal("QuickFacts", opened.DocumentData.Sections(0).DataElements(0).ElementName)
        Finally
            ' OpenWithFilePath is shared startup state, so it is cleared for later tests that
            ' start a workspace.
            MyGlobalVariables.OpenWithFilePath = String.Empty
            workspace.Dispose()
            File.Delete(filePath)
        End Try
    End Sub

    ''' <summary>
    ''' File > Save as Template, then File > New from Template on it. A timer answers each dialog as
    ''' a person would: the template's name; the template's file name in the folder the open dialog
    ''' starts in; Cancel on the dialog that Save then shows.
    ''' </summary>
    <Fact>
    Public Sub NewFromTemplateStartsAnUntitledDocumentThatSaveAsksANameFor()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim templatePath As String = Path.Combine(Path.GetTempPath(), "Division Sheet.mrd")
        ' Pointing the templates folder at the temp folder puts the saved template at
        ' templatePath. It also makes the open dialog start where the template file is.
        FormWorkspace.AppSettings.MyDefaultFolders.Templates = Path.GetTempPath()
        ' shown collects the title of each modal dialog the timer finds, in the order the dialogs
        ' appear.
        Dim shown As New List(Of String)
        ' The answers are used in order: first the template name for Save as Template, then the
        ' file name for the open dialog. Once the queue is empty, the timer presses Cancel
        ' instead.
        Dim answers As New Queue(Of Action(Of Form))
        answers.Enqueue(Sub(f) f.Controls("TextBoxName").Text = "Division Sheet")
        ' The open dialog's file-name box is found as its one editable drop-down combo box.
        answers.Enqueue(Sub(f) f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = "Division Sheet.mrd")
        ' The timer ticks on the UI thread, so it still fires while a modal dialog runs its own
        ' message loop and blocks the menu click.
        Dim answerer As New Timer With {.Interval = 300}
        AddHandler answerer.Tick, Sub()
                                      ' Of the open forms, the last modal one is taken as the
                                      ' dialog now waiting for an answer.
                                      Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                      If dialog Is Nothing Then Exit Sub
                                      shown.Add(dialog.Text)
                                      If answers.Count = 0 Then
                                          CType(dialog.CancelButton, Button).PerformClick()
                                      Else
                                          answers.Dequeue()(dialog)
                                          CType(dialog.AcceptButton, Button).PerformClick()
                                      End If
                                  End Sub
        answerer.Start()
        Try
            ExerciseFamiliesTests.AddFromMenu(workspace, "Basic Division")
            Dim fileMenu As ToolStripMenuItem = CType(workspace.MainMenuStrip.Items("MenuItemFile"), ToolStripMenuItem)
            fileMenu.DropDownItems("MenuItemSaveAsTemplate").PerformClick()
            ' The template's bytes are kept so the test can later show that saving the new
            ' document did not overwrite the template.
            Dim template As Byte() = File.ReadAllBytes(templatePath)

            fileMenu.DropDownItems("MenuItemNewFromTemplate").PerformClick()
            ' DoEvents lets pending UI work finish before the selected view is read.
            Application.DoEvents()
            Dim opened As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            ' A document made from a template gets the next default name rather than the
            ' template's file name.
            Assert.Equal("Document2", opened.FileName)
            Assert.Equal("BasicDivision", opened.DocumentData.Sections(0).DataElements(0).ElementName)

            fileMenu.DropDownItems("MenuItemSave").PerformClick()
            ' The three dialogs are the template name, the open dialog and the Save As that gets
            ' Cancel.
            Assert.Equal(3, shown.Count)
            Assert.Equal("Save As", shown(2))
            Assert.Equal(template, File.ReadAllBytes(templatePath))
        Finally
            answerer.Dispose()
            workspace.Dispose()
            File.Delete(templatePath)
        End Try
    End Sub

    ''' <summary>
    ''' File > Save as Template under a name whose file cannot be made (a folder of that name is in
    ''' the templates folder): a warning tells why and the template is not saved.
    ''' </summary>
    <Fact>
    Public Sub TemplateWhoseFileCannotBeMadeShowsWhy()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim taken As String = Path.Combine(Path.GetTempPath(), "Taken Sheet.mrd")
        ' A folder with the template's file name makes creating that file fail.
        Directory.CreateDirectory(taken)
        FormWorkspace.AppSettings.MyDefaultFolders.Templates = Path.GetTempPath()
        Dim shown As New List(Of String)
        Dim answerer As New Timer With {.Interval = 300}
        AddHandler answerer.Tick, Sub()
                                      Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                      If dialog Is Nothing Then Exit Sub
                                      ' Type names are recorded here because the warning is
                                      ' recognised by its type name.
                                      shown.Add(dialog.GetType().Name)
                                      If dialog.GetType().Name.Contains("MessageBox") Then
                                          dialog.Close()
                                      Else
                                          ' Any modal dialog that is not the warning is taken as
                                          ' the template-name dialog.
                                          dialog.Controls("TextBoxName").Text = "Taken Sheet"
                                          CType(dialog.AcceptButton, Button).PerformClick()
                                      End If
                                  End Sub
        answerer.Start()
        Try
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            ' Run returns the command's result, which is False when the template is not saved.
            Assert.False(CBool(DocumentTests.Run(view, "SaveAsTemplate")))
            Assert.Equal({"FormAddTemplate", "MessageBoxForm"}, shown)
        Finally
            answerer.Dispose()
            workspace.Dispose()
            ' The folder is still empty, since nothing was saved, so Directory.Delete can remove
            ' it.
            Directory.Delete(taken)
        End Try
    End Sub

    ''' <summary>
    ''' File > New, then the left tab and File > Close: the other document is the selected one and
    ''' its view shows.
    ''' </summary>
    <Fact>
    Public Sub ClosingTheLeftDocumentShowsTheOtherOne()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim fileMenu As ToolStripMenuItem = CType(workspace.MainMenuStrip.Items("MenuItemFile"), ToolStripMenuItem)
            ' New adds a second document, Document2, beside the one the workspace starts with.
            fileMenu.DropDownItems("MenuItemNew").PerformClick()
            Dim tabs As TabControl = CType(workspace.Controls.Find("TabControlDocuments", True)(0), TabControl)
            ' Selecting index 0 makes the starting document the one that Close acts on.
            tabs.SelectedIndex = 0
            fileMenu.DropDownItems("MenuItemClose").PerformClick()
            Application.DoEvents()
            Dim remaining As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Assert.Equal("Document2", remaining.FileName)
            ' The remaining document must be both selected and shown, not selected with its view
            ' still hidden.
            Assert.True(remaining.Visible)
        Finally
            workspace.Dispose()
        End Try
    End Sub

End Class
