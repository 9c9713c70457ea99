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

End Class
