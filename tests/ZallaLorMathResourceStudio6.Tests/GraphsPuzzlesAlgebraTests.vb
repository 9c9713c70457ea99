Imports System.Reflection
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' The activities of graphs, coordinates, algebra, puzzles and custom word problems (issue 12).
''' </summary>
Public Class GraphsPuzzlesAlgebraTests

#Region " Through the main window "
    Private Shared Function StartWorkspace() As FormWorkspace
        Dim myProject As Type = GetType(FormWorkspace).Assembly.GetType("ZallaLor.MathResourceStudio6.My.MyProject")
        Dim forms As Object = myProject.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Dim workspace As FormWorkspace = CType(forms.GetType().GetProperty("FormWorkspace").GetValue(forms), FormWorkspace)
        workspace.Show()
        Application.DoEvents()
        Return workspace
    End Function

    Private Shared Function ActiveView(workspace As FormWorkspace) As UDocumentView
        Dim tabs As SuperTabControl = CType(workspace.Controls.Find("TabControlDocuments", True)(0), SuperTabControl)
        Return CType(tabs.SelectedTab.AttachedControl.Controls(0), UDocumentView)
    End Function

    Private Shared Function ElementXml(element As Element) As String
        Dim sw As New StringWriter()
        Dim writer As New XmlTextWriter(sw)
        element.WriteElement(writer)
        writer.Flush()
        Return sw.ToString()
    End Function

    ''' <summary>
    ''' Chooses the activity in the Activities menu, saves the document the way Save does and opens
    ''' it again in a new tab: the opened activity writes the same exercises.
    ''' </summary>
    <Theory>
    <InlineData("Bar Graphs - Graph Paper", "GraphPaper.BarGraphs")>
    <InlineData("Line Graphs - Graph Paper", "GraphPaper.LineGraphs")>
    <InlineData("XY Graphs", "GraphPaper.XYGraphs")>
    <InlineData("Bar Graphs", "MakeABarGraph.BarGraphs")>
    <InlineData("Line Graphs", "MakeALineGraph.LineGraphs")>
    <InlineData("Plot Lines", "Coordinates.PlotLines")>
    <InlineData("Slope-Intercept Form", "Coordinates.SlopeIntercept")>
    <InlineData("Inequalities", "Algebra.Inequalities")>
    <InlineData("Across-Downs", "Puzzles.AcrossDowns")>
    <InlineData("Addition Box", "Puzzles.AdditionBox")>
    <InlineData("Multiplication Box", "Puzzles.MultiplicationBox")>
    <InlineData("Secret Trails", "Puzzles.SecretTrails")>
    <InlineData("Sudoku", "Puzzles.Sudoku")>
    Public Sub ActivityFromTheListIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        Dim workspace As FormWorkspace = StartWorkspace()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), elementName & ".mrd")
        Try
            Dim activities As ToolStripMenuItem = CType(workspace.MainMenuStrip.Items("MenuItemActivities"), ToolStripMenuItem)
            activities.DropDownItems.Cast(Of ToolStripItem)().First(Function(item) item.Text = listName).PerformClick()
            Application.DoEvents()

            Dim view As UDocumentView = ActiveView(workspace)
            Dim added As Element = view.DocumentData.Sections(0).DataElements(0)
            Assert.Equal(elementName, added.ElementName)
            Assert.True(added.Items.Count > 0)

            ' SaveDocument is what Save runs once the path is known; called straight, a failure
            ' shows here instead of falling back to the save-as dialog.
            Dim xml As String = ElementXml(added)
            view.FilePath = path
            Using stream As FileStream = File.Create(path)
                Assert.True(CBool(GetType(UDocumentView).GetMethod("SaveDocument", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(view, {stream})))
            End Using
            GetType(UDocumentView).GetProperty("DocumentIsChanged", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(view, False)
            workspace.CloseActiveDocument()
            workspace.OpenDocument(path)
            Application.DoEvents()

            Dim opened As Element = ActiveView(workspace).DocumentData.Sections(0).DataElements(0)
            Assert.NotSame(added, opened)
            Assert.Equal(added.Items.Count, opened.Items.Count)
            Assert.Equal(xml, ElementXml(opened))
        Finally
            workspace.Dispose()
            If File.Exists(path) Then File.Delete(path)
        End Try
    End Sub
#End Region

End Class
