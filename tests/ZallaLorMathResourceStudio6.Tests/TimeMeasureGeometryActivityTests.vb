Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.DocData

''' <summary>
''' Time, measurement, money and geometry activities, as a user takes them: chosen from the
''' Activities menu, saved and opened again.
''' </summary>
Public Class TimeMeasureGeometryActivityTests

    Friend Shared Function SelectedView(workspace As FormWorkspace) As UDocumentView
        ' The SuperTabControl named TabControlDocuments is searched for through all child
        ' controls. The document view is taken as the first control of the selected tab's attached
        ' panel, and the (0) index throws if the tab control is not found.
        Dim tabs As SuperTabControl = CType(workspace.Controls.Find("TabControlDocuments", True)(0), SuperTabControl)
        Return CType(tabs.SelectedTab.AttachedControl.Controls(0), UDocumentView)
    End Function

    ''' <summary>The Sections part of the document as the view saves it.</summary>
    Friend Shared Function SavedSections(view As UDocumentView, filePath As String) As String
        ' The stream is closed before ReadAllText, so the whole save is on disk when it is read.
        ' The call through DocumentTests.Run must return True.
        Using stream As FileStream = File.Create(filePath)
            Assert.True(CBool(DocumentTests.Run(view, "SaveDocument", stream)))
        End Using
        Dim text As String = File.ReadAllText(filePath)
        ' The result runs from the start of "<Sections" up to, but not including, "</Sections>".
        ' Both saves are cut the same way, so they can be compared directly. If either tag is
        ' missing, IndexOf gives -1 and Substring throws.
        Return text.Substring(text.IndexOf("<Sections"), text.IndexOf("</Sections>") - text.IndexOf("<Sections"))
    End Function

    ''' <summary>
    ''' Closes every message box the program shows while the test runs (the notice of repeated
    ''' exercises, for one), so none is left waiting.
    ''' </summary>
    Friend Shared Function CloseMessageBoxes(shown As List(Of String)) As Timer
        ' This is a Windows Forms timer, so Tick runs on the UI thread whenever messages are
        ' pumped, including inside a modal box's own message loop. The caller must Dispose it to
        ' stop it.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' OpenForms is copied with ToList first, because closing a
                                    ' form changes that collection while it is being enumerated.
                                    For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If form.GetType().Name.Contains("MessageBox") Then
                                            ' For each box, the texts of its controls are joined
                                            ' by spaces and its caption is appended with no
                                            ' separator between them.
                                            shown.Add(String.Join(" ", form.Controls.Cast(Of Control)().Select(Function(c) c.Text)) & form.Text)
                                            form.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        Return closer
    End Function

    <Theory>
    <InlineData("Telling Time", "TellingTime")>
    <InlineData("Time Passages", "TimePassages")>
    <InlineData("Time Conversions", "TimeConversions")>
    <InlineData("Metric Weights and Measures", "MetricMeasure")>
    <InlineData("US Weights and Measures", "USMeasure")>
    <InlineData("Temperature Conversion", "Measurement.TemperatureConversion")>
    <InlineData("Reading Thermometers", "Measurement.ReadingThermometers")>
    <InlineData("Money in Words", "Money.MoneyInWords")>
    <InlineData("Angles", "Angles")>
    <InlineData("Circles", "Circles")>
    <InlineData("Volume Cubes", "Geometry.Cubes")>
    <InlineData("Perimeter and Area", "Geometry.PerimeterArea")>
    <InlineData("Polygons", "Geometry.Polygons")>
    Public Sub ActivityFromTheMenuIsSavedAndOpenedWithTheSameExercises(listName As String, elementName As String)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim closer As Timer = CloseMessageBoxes(New List(Of String))
        ' The file name includes the element name, so the cases of the theory write to separate
        ' files.
        Dim filePath As String = Path.Combine(Path.GetTempPath(), "time-measure-geometry-" & elementName & ".mrd")
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, listName)
            Dim view As UDocumentView = SelectedView(workspace)
            ' ElementName must match the expected name, which ties each menu entry to the element
            ' it creates.
            Assert.Equal(elementName, added.ElementName)
            Assert.True(added.Items.Count > 0)
            Dim saved As String = SavedSections(view, filePath)

            workspace.OpenDocument(filePath)
            ' OpenDocument opens the file in a new tab, and DoEvents processes the pending
            ' messages before the selected view is read.
            Application.DoEvents()
            Dim opened As UDocumentView = SelectedView(workspace)
            ' NotSame makes sure the checks below read the reopened document and not the one that
            ' was saved.
            Assert.NotSame(view, opened)
            Assert.Equal(added.Items.Count, opened.DocumentData.Sections(0).DataElements(0).Items.Count)
            ' Saving the reopened document must produce the same Sections text, so the exercises
            ' come back unchanged.
            Assert.Equal(saved, SavedSections(opened, filePath))
        Finally
            ' Cleanup runs even when an assertion fails: the timer is stopped, the workspace
            ' disposed and the temporary file deleted.
            closer.Dispose()
            workspace.Dispose()
            File.Delete(filePath)
        End Try
    End Sub

    ''' <summary>
    ''' Edit on one money exercise, after Shuffle, after Undo (which puts back a clone of the set) or
    ''' after Move Up (which moves a clone of it), takes the new amount from its editor and changes
    ''' that exercise's answer, in the set and in the document saved and opened again.
    ''' </summary>
    <Theory>
    <InlineData("Shuffle")>
    <InlineData("Undo")>
    <InlineData("Move")>
    Public Sub EditingAMoneyExerciseChangesItsAnswer(after As String)
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        ' This timer is started just before EditItem. It finds any open MoneyInWordsEditor, types
        ' 12.5 into TextBox1 and presses OK.
        Dim editorFill As New Timer With {.Interval = 200}
        AddHandler editorFill.Tick, Sub()
                                        For Each editor As Money.MoneyInWordsEditor In Application.OpenForms.OfType(Of Money.MoneyInWordsEditor)().ToList()
                                            editor.Controls.Find("TextBox1", True)(0).Text = "12.5"
                                            CType(editor.Controls.Find("ButtonOk", True)(0), Button).PerformClick()
                                        Next
                                    End Sub
        Dim filePath As String = Path.Combine(Path.GetTempPath(), "money-edit-" & after & ".mrd")
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, "Money in Words")
            Dim view As UDocumentView = SelectedView(workspace)
            If after = "Undo" Then
                ' Changed instructions put the document on the undo stack.
                added.Instructions.Text = "Write the amounts in words."
                DocumentTests.Run(view, "RefreshActiveElementAndBuild")
                view.Undo()
                ' The set is read again from the document, because after Undo the document holds a
                ' clone and the old reference points elsewhere.
                added = CType(view.DocumentData.Sections(0).DataElements(0), ExerciseSet)
            ElseIf after = "Move" Then
                ExerciseFamiliesTests.AddFromMenu(workspace, "Money in Words")
                view.MoveItemUp()
                ' The second set was added after the first, and MoveItemUp changes their order.
                ' The set at index 0 is then taken as the one to edit.
                added = CType(view.DocumentData.Sections(0).DataElements(0), ExerciseSet)
            Else
                added.Shuffle()
            End If
            Dim exercise As Items.Exercise = CType(added.Items(0), Items.Exercise)
            editorFill.Start()
            Assert.True(added.EditItem(exercise))
            ' An amount of 12.5 must read as twelve dollars fifty cents, both right after the edit
            ' and after the document is saved and opened again.
            Assert.Equal("twelve dollars fifty cents", exercise.AcquireFormattedSolution())
            SavedSections(view, filePath)
            workspace.OpenDocument(filePath)
            Application.DoEvents()
            Dim opened As Element = SelectedView(workspace).DocumentData.Sections(0).DataElements(0)
            Assert.Equal("twelve dollars fifty cents", CType(opened.Items(0), Items.Exercise).AcquireFormattedSolution())
        Finally
            editorFill.Dispose()
            workspace.Dispose()
            File.Delete(filePath)
        End Try
    End Sub

    ''' <summary>
    ''' The time conversions chosen in the selector are the only ones the new exercises use.
    ''' </summary>
    <Fact>
    Public Sub ChosenTimeConversionsAreTheOnesGenerated()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Dim choose As New Timer With {.Interval = 200}
        ' For each open selector, only "Days to Weeks" is checked, every other pair is unchecked,
        ' and OK is pressed.
        AddHandler choose.Tick, Sub()
                                    For Each selector As TimeConversionSelector In Application.OpenForms.OfType(Of TimeConversionSelector)().ToList()
                                        Dim pairs As CheckedListBox = CType(selector.Controls.Find("CheckedListBoxPairs", True)(0), CheckedListBox)
                                        For i As Integer = 0 To pairs.Items.Count - 1
                                            pairs.SetItemChecked(i, CStr(pairs.Items(i)) = "Days to Weeks")
                                        Next
                                        CType(selector.Controls.Find("ButtonOk", True)(0), Button).PerformClick()
                                    Next
                                End Sub
        Try
            Dim added As TimeConversions = CType(ExerciseFamiliesTests.AddFromMenu(workspace, "Time Conversions"), TimeConversions)
            choose.Start()
            ' EditElement1 must return True. Afterwards the unit list holds only Days to Weeks,
            ' and every value set uses that pair.
            Assert.True(added.EditElement1())
            Assert.Equal({"Days to Weeks"}, added.TimeConversionUnits.Cast(Of TimeConversionUnit)().Select(Function(u) u.Name).ToArray())
            Assert.All(added.ValueSets.Cast(Of TimeConversionValueSet)(), Sub(v) Assert.Equal("Days to Weeks", v.UnitPairName))
        Finally
            choose.Dispose()
            workspace.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A deleted Circles set comes back on undo laid out as before: deleting it disposed only its
    ''' circles' own fonts, not the set's font that the undo copy shares and measures with.
    ''' </summary>
    <Fact>
    Public Sub DeletedCirclesComeBackOnUndoWithTheSameLayout()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim added As ExerciseSet = ExerciseFamiliesTests.AddFromMenu(workspace, "Circles")
            Dim view As UDocumentView = SelectedView(workspace)
            ' InnerHeight is recorded before the delete, so the restored set's layout can be
            ' compared with it.
            Dim height As Integer = CType(added.Items(0), Items.Exercise).InnerHeight
            DocumentTests.Run(view, "DeleteObject")
            view.Undo()
            Dim restored As Element = view.DocumentData.Sections(0).DataElements(0)
            Assert.IsType(Of Circles)(restored)
            ' The restored element must still be a Circles set, and its first exercise must
            ' measure to the same InnerHeight.
            Assert.Equal(height, CType(restored.Items(0), Items.Exercise).InnerHeight)
        Finally
            workspace.Dispose()
        End Try
    End Sub

End Class
