Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' Exercise families that had no exercise set (issue 13), as a user takes them: chosen from the
''' Activities menu, written as a saved document holds them and read back.
''' </summary>
Public Class ExerciseFamiliesTests

    ''' <summary>The activity that the menu entry puts on the page of a new document.</summary>
    Friend Shared Function AddFromMenu(workspace As FormWorkspace, listName As String) As ExerciseSet
        Dim activities As ToolStripMenuItem = CType(workspace.MainMenuStrip.Items("MenuItemActivities"), ToolStripMenuItem)
        activities.DropDownItems.Cast(Of ToolStripItem)().First(Function(item) item.Text = listName).PerformClick()
        Application.DoEvents()
        Dim tabs As SuperTabControl = CType(workspace.Controls.Find("TabControlDocuments", True)(0), SuperTabControl)
        Dim view As UDocumentView = CType(tabs.SelectedTab.AttachedControl.Controls(0), UDocumentView)
        Return CType(view.DocumentData.Sections(0).DataElements(0), ExerciseSet)
    End Function

    ''' <summary>The set as it writes itself into a saved document.</summary>
    Friend Shared Function Written(element As ExerciseSet) As String
        Using text As New StringWriter()
            Using writer As New XmlTextWriter(text)
                element.WriteElement(writer)
            End Using
            Return text.ToString()
        End Using
    End Function

    ''' <summary>A new set of the saved class, as opening a document makes it, read from what the set wrote.</summary>
    Friend Shared Function ReadBack(element As ExerciseSet, xml As String) As ExerciseSet
        Dim opened As ExerciseSet = CType(Activator.CreateInstance(element.GetType()), ExerciseSet)
        Dim iterator As XPathNodeIterator = New XPathDocument(New StringReader(xml)).CreateNavigator().SelectChildren(XPathNodeType.Element)
        iterator.MoveNext()
        opened.ReadElement(iterator)
        opened.SetupAfterOpen(600)
        Return opened
    End Function

    <Theory>
    <InlineData("Greatest Common Factor", "Numeration.GreatestCommonFactor")>
    <InlineData("Lowest Common Multiple", "Numeration.LowestCommonMultiple")>
    <InlineData("Match-Up", "BasicNumberOperations.MatchUp")>
    <InlineData("Table Drills Addition", "TableDrillAddition")>
    <InlineData("Table Drills Subtraction", "TableDrillSubtraction")>
    <InlineData("Table Drills Multiplication", "TableDrillMultiplication")>
    <InlineData("Table Drills Division", "TableDrillDivision")>
    Public Sub ActivityFromTheMenuIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = AddFromMenu(workspace, listName)
            Assert.Equal(elementName, added.ElementName)
            Assert.True(added.Items.Count > 0)
            Dim saved As String = Written(added)

            Dim opened As ExerciseSet = ReadBack(added, saved)
            Assert.Equal(added.Items.Count, opened.Items.Count)
            Assert.Equal(saved, Written(opened))
        Finally
            workspace.Dispose()
        End Try
    End Sub

End Class
