Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' The exercise families taken from the end of issue 13's list, as a user takes them: chosen from
''' the Activities menu, written as a saved document holds them and read back.
''' </summary>
Public Class ExerciseFamiliesEndTests

    <Theory>
    <InlineData("Rectangular Coordinates", "Coordinates.RectangularCoordinates")>
    <InlineData("Single Rectangular Coordinates", "Coordinates.SingleRectangularCoordinates")>
    <InlineData("Volume", "Geometry.Volume")>
    Public Sub ActivityFromTheMenuIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Assert.Equal(elementName, added.ElementName)
            Assert.True(added.Items.Count > 0)
            Dim saved As String = ExerciseFamiliesTests.Written(added)

            Dim opened As ExerciseSet = ExerciseFamiliesTests.ReadBack(added, saved)
            Assert.Equal(added.Items.Count, opened.Items.Count)
            Assert.Equal(saved, ExerciseFamiliesTests.Written(opened))
        Finally
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each exercise has the asked number of different points, inside the axes: from -max to max
    ''' on four quadrants, from 0 to max on a single one.
    ''' </summary>
    <Theory>
    <InlineData("Rectangular Coordinates", -7)>
    <InlineData("Single Rectangular Coordinates", 0)>
    Public Sub PointsAreDifferentAndInsideTheAxes(listName As String, low As Integer)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Dim document As New XmlDocument()
            document.LoadXml(ExerciseFamiliesTests.Written(added))
            Dim valueSets As XmlNodeList = document.SelectNodes("//*[local-name()='valueSet']")
            Assert.Equal(added.Items.Count, valueSets.Count)
            For Each valueSet As XmlNode In valueSets
                Dim points = valueSet.SelectNodes(".//*[local-name()='coordinate']").Cast(Of XmlNode)().
                    Select(Function(e) (CInt(e.Attributes("coordinateX").Value), CInt(e.Attributes("coordinateY").Value))).ToList()
                Assert.Equal(6, points.Count)
                Assert.Equal(points.Count, points.Distinct().Count())
                Assert.All(points, Sub(p) Assert.InRange(p.Item1, low, 7))
                Assert.All(points, Sub(p) Assert.InRange(p.Item2, low, 7))
            Next
        Finally
            workspace.Dispose()
        End Try
    End Sub

End Class
