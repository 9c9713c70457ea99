Imports System.Reflection
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

Public Class WorkspaceTests

    ''' <summary>
    ''' Shows My.Forms.FormWorkspace, the instance that My.Application makes the main form and that
    ''' the other files call.
    ''' </summary>
    Private Shared Function StartWorkspace() As FormWorkspace
        Dim myProject As Type = GetType(FormWorkspace).Assembly.GetType("ZallaLor.MathResourceStudio6.My.MyProject")
        Dim forms As Object = myProject.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Dim workspace As FormWorkspace = CType(forms.GetType().GetProperty("FormWorkspace").GetValue(forms), FormWorkspace)
        workspace.Show()
        Application.DoEvents()
        Return workspace
    End Function

    <Fact>
    Public Sub ChoosingAnActivityFromTheListPutsItOnThePage()
        Dim workspace As FormWorkspace = StartWorkspace()
        Try
            Dim activities As ToolStripMenuItem = CType(workspace.MainMenuStrip.Items("MenuItemActivities"), ToolStripMenuItem)
            activities.DropDownItems.Cast(Of ToolStripItem)().First(Function(item) item.Text = "Advanced Addition").PerformClick()
            Application.DoEvents()

            Dim tabs As SuperTabControl = CType(workspace.Controls.Find("TabControlDocuments", True)(0), SuperTabControl)
            Dim view As UDocumentView = CType(tabs.SelectedTab.AttachedControl.Controls(0), UDocumentView)
            Dim added As Element = view.DocumentData.Sections(0).DataElements(0)
            Assert.Equal("AdvancedAddition", added.ElementName)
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
        Dim workspace As FormWorkspace = StartWorkspace()
        Try
            CType(workspace.MainMenuStrip.Items("MenuItemActivities"), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem)().First(Function(item) item.Text = "Quick Facts").PerformClick()
            Dim view As UDocumentView = SelectedView(workspace)
            view.FilePath = filePath
            Assert.True(CBool(GetType(UDocumentView).GetMethod("Save", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(view, Nothing)))
            workspace.Dispose()

            MyGlobalVariables.OpenWithFilePath = filePath
            workspace = StartWorkspace()
            Dim opened As UDocumentView = SelectedView(workspace)
            Assert.Equal(filePath, opened.FilePath)
            Assert.Equal("QuickFacts", opened.DocumentData.Sections(0).DataElements(0).ElementName)
        Finally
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
        Dim workspace As FormWorkspace = StartWorkspace()
        Dim templatePath As String = Path.Combine(Path.GetTempPath(), "Division Sheet.mrd")
        FormWorkspace.AppSettings.MyDefaultFolders.Templates = Path.GetTempPath()
        Dim shown As New List(Of String)
        Dim answers As New Queue(Of Action(Of Form))
        answers.Enqueue(Sub(f) f.Controls("TextBoxName").Text = "Division Sheet")
        answers.Enqueue(Sub(f) f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = "Division Sheet.mrd")
        Dim answerer As New Timer With {.Interval = 300}
        AddHandler answerer.Tick, Sub()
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
            CType(workspace.MainMenuStrip.Items("MenuItemActivities"), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem)().First(Function(item) item.Text = "Basic Division").PerformClick()
            Dim fileMenu As ToolStripMenuItem = CType(workspace.MainMenuStrip.Items("MenuItemFile"), ToolStripMenuItem)
            fileMenu.DropDownItems("MenuItemSaveAsTemplate").PerformClick()
            Dim template As Byte() = File.ReadAllBytes(templatePath)

            fileMenu.DropDownItems("MenuItemNewFromTemplate").PerformClick()
            Application.DoEvents()
            Dim opened As UDocumentView = SelectedView(workspace)
            Assert.Equal("Document2", opened.FileName)
            Assert.Equal("BasicDivision", opened.DocumentData.Sections(0).DataElements(0).ElementName)

            fileMenu.DropDownItems("MenuItemSave").PerformClick()
            Assert.Equal(3, shown.Count)
            Assert.Equal("Save As", shown(2))
            Assert.Equal(template, File.ReadAllBytes(templatePath))
        Finally
            answerer.Dispose()
            workspace.Dispose()
            File.Delete(templatePath)
        End Try
    End Sub

    Private Shared Function SelectedView(workspace As FormWorkspace) As UDocumentView
        Dim tabs As SuperTabControl = CType(workspace.Controls.Find("TabControlDocuments", True)(0), SuperTabControl)
        Return CType(tabs.SelectedTab.AttachedControl.Controls(0), UDocumentView)
    End Function

End Class
