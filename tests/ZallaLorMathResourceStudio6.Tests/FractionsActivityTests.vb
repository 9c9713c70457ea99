Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' The activities about fractions, decimals, percent and ratio.
''' </summary>
Public Class FractionsActivityTests

#Region " Through the main window "
    ''' <summary>
    ''' Chooses the activity in the Activities menu, saves the document the way Save does and opens
    ''' it again in a new tab: the opened activity writes the same exercises and the same answers.
    ''' </summary>
    <Theory>
    <InlineData("Comparing Fractions", "Fractions.ComparingFractions")>
    <InlineData("Division with Whole Numbers", "Fractions.DivisionWholeNumbers")>
    <InlineData("Equivalent Fractions", "Fractions.EquivalentFractions")>
    <InlineData("Fraction Identification - Grids", "Fractions.FractionGrids")>
    <InlineData("Fraction Identification - Rectangles", "Fractions.FractionRectangles")>
    <InlineData("Fractions and Decimals", "Fractions.FractionsDecimals")>
    <InlineData("Mixed Operations with Fractions", "Fractions.MixedOperations")>
    <InlineData("Multiplication with Whole Numbers", "Fractions.MultiplicationXWholeNumbers")>
    <InlineData("Simplifying Fractions", "Fractions.SimplifyingFractions")>
    <InlineData("Percent - Basic", "PercentBasic")>
    <InlineData("Percent - Advanced", "PercentAdvanced")>
    <InlineData("Percent and Decimals", "PercentDecimals")>
    <InlineData("Ratio Conversions", "RatioPercent.RatioConversions")>
    Public Sub ActivityFromTheListIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        ' The temporary file is named after the element, so each case writes its own file. Finally
        ' deletes it.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "fractions-" & elementName & ".mrd")
        Try
            Dim added As Element = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Dim view As UDocumentView = TimeMeasureGeometryActivityTests.SelectedView(workspace)
            Assert.Equal(elementName, added.ElementName)
            Assert.True(added.Items.Count > 0)

            Using stream As FileStream = File.Create(path)
                ' SaveDocument is called on the view by name and must return True. Using closes
                ' the file before OpenDocument reads it.
                Assert.True(CBool(DocumentTests.Run(view, "SaveDocument", stream)))
            End Using
            ' The saved file opens in a new tab. DoEvents lets that tab become the selected view
            ' before it is read.
            workspace.OpenDocument(path)
            Application.DoEvents()

            Dim opened As Element = TimeMeasureGeometryActivityTests.SelectedView(workspace).DocumentData.Sections(0).DataElements(0)
            ' NotSame makes sure the compared element came from the file and not from the first
            ' tab.
            Assert.NotSame(added, opened)
            Assert.Equal(added.Items.Count, opened.Items.Count)
            Assert.Equal(NumbersActivitiesTests.ElementXml(added), NumbersActivitiesTests.ElementXml(opened))
            ' Items that are not exercises are skipped. For each exercise, the formatted answer
            ' must match the one at the same index in the opened activity.
            For i As Integer = 0 To added.Items.Count - 1
                Dim exercise As Items.Exercise = TryCast(added.Items(i), Items.Exercise)
                If exercise IsNot Nothing Then Assert.Equal(exercise.AcquireFormattedSolution(), CType(opened.Items(i), Items.Exercise).AcquireFormattedSolution())
            Next
        Finally
            workspace.Dispose()
            ' The file is deleted only after the workspace is disposed, and only if Save created
            ' it.
            If File.Exists(path) Then File.Delete(path)
        End Try
    End Sub
#End Region

End Class
