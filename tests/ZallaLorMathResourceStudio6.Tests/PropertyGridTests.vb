Imports System.Windows.Forms
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' The element property grid (MyPropertyGridCollection) filled by the title group's own
''' GetProperties, edited the way a person edits it.
''' </summary>
Public Class PropertyGridTests

    ''' <summary>A title group element holding the picture and lines settings.</summary>
    Private Class TitleGroupElement
        Inherits DocObject
        ''' <summary>
        ''' Both settings objects are ReadOnly, so the same instances stay on the element. The tests
        ''' read them back after an edit in the grid to see whether the edit reached the element.
        ''' </summary>
        Public ReadOnly Picture As New TitleGroupPicture
        Public ReadOnly Lines As New TitleGroupLines
        ''' <summary>
        ''' Both groups go under the root category with id 1, Picture first and then Lines. Later
        ''' tests find this category with FindProperty(1) and expect its first child to be the
        ''' Picture group.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            Dim category = propGrid.AppendRootCategory(1, "Title Group Options")
            Picture.GetProperties(propGrid, category)
            Lines.GetProperties(propGrid, category)
        End Sub
        ''' <summary>
        ''' CloneBase gets a new TitleGroupElement rather than a plain DocObject, so the instance it
        ''' works on has this nested type.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Return CloneBase(New TitleGroupElement)
        End Function
    End Class

    ''' <summary>
    ''' This collects every control beneath the given one, depth first, and leaves out the control
    ''' itself. Each child is added before its own children, so editors and labels nested at any
    ''' depth are included.
    ''' </summary>
    Private Shared Function Descendants(control As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each child As Control In control.Controls
            found.Add(child)
            found.AddRange(Descendants(child))
        Next
        Return found
    End Function

    ''' <summary>The first in-place control of type T in a row whose label reads label.</summary>
    Private Shared Function Editor(Of T As Control)(grid As Control, label As String) As T
        ' This finds every Label whose text equals the given label exactly, then searches that
        ' label's siblings (the controls of its parent row) for controls of type T. For example,
        ' "Width" leads to the up-down editor that shares a parent with the Width label. First
        ' throws when no row or no editor of type T matches, and that fails the calling test.
        Return Descendants(grid).OfType(Of Label)().Where(Function(l) l.Text = label).SelectMany(Function(l) l.Parent.Controls.OfType(Of T)()).First()
    End Function

    Private Shared Sub WithGrid(Of T As DocObject)(element As T, use As Action(Of MyPropertyGridCollection, T))
        ' Leaving the Using block disposes the form and, with it, the grid it contains. This
        ' happens once use returns, and also when an assertion inside use throws.
        Using form As New Form With {.Width = 500, .Height = 700}
            Dim grid As New MyPropertyGridCollection
            form.Controls.Add(grid)
            ' Setup runs after the grid is on the form and before any element is loaded. The form
            ' is then shown, and only after that is the element loaded.
            grid.Setup()
            form.Show()
            grid.LoadProperties(element)
            ' Every row is expanded after loading, so rows inside nested groups, such as Picture's
            ' Alignment and Visible, are open when the tests look up their editors.
            grid.ExpandAllProperties(True)
            grid.Refresh()
            use(grid, element)
        End Using
    End Sub

    ''' <summary>
    ''' This overload is for tests that need only a freshly made TitleGroupElement with its default
    ''' settings.
    ''' </summary>
    Private Shared Sub WithGrid(use As Action(Of MyPropertyGridCollection, TitleGroupElement))
        WithGrid(New TitleGroupElement, use)
    End Sub

    <Fact>
    Public Sub EachFeelWritesTheElementAndAsksForARefresh()
        WithGrid(Sub(grid, element)
                     Dim refreshes As Integer = 0
                     ' The handler counts OnDocumentRefresh raises. Three edits follow (alignment,
                     ' visibility and line width), and the final count of 3 expects one refresh
                     ' for each.
                     AddHandler grid.OnDocumentRefresh, Sub() refreshes += 1

                     Dim align = Editor(Of VisualHint.SmartPropertyGrid.PropInPlaceRadioButton)(grid, "Alignment")
                     ' The Alignment editor holds one RadioButton for each choice. Clicking the
                     ' one labelled Left has to set PictureAlign on the element.
                     align.Controls.OfType(Of RadioButton)().First(Function(r) r.Text = "Left").PerformClick()
                     Assert.Equal(PictureAlignmentEnumeration.Left, element.Picture.PictureAlign)

                     ' Changing Checked directly on the editor's inner CheckBox must clear
                     ' PictureVisible.
                     Editor(Of VisualHint.SmartPropertyGrid.PropInPlaceCheckbox)(grid, "Visible").Controls.OfType(Of CheckBox)().First().Checked = False
                     Assert.False(element.Picture.PictureVisible)

                     Dim width = Editor(Of VisualHint.SmartPropertyGrid.PropInPlaceUpDown)(grid, "Width")
                     ' The first Button found inside the up-down editor is clicked. The test does
                     ' not depend on its direction, only on the box text matching the LineWidth
                     ' the element ends up with.
                     Descendants(width).OfType(Of Button)().First().PerformClick()
                     Assert.Equal(element.Lines.LineWidth.ToString(), width.TextBox.Text)
                     Assert.Equal(3, refreshes)
                 End Sub)
    End Sub

    <Fact>
    Public Sub QuickFactsOperationBoxesSetTheirBitsAndRegenerate()
        ' FormWorkspace.AppSettings is shared. It gets a new MyApplicationSettings only when it is
        ' still Nothing, so settings made by an earlier test stay in place.
        If FormWorkspace.AppSettings Is Nothing Then FormWorkspace.AppSettings = New MyApplicationSettings
        WithGrid(New QuickFacts, Sub(grid, quickFacts)
                                     Dim generated As Integer = 0
                                     AddHandler grid.OnExerciseSetGenerate, Sub() generated += 1
                                     Dim boxes = Editor(Of VisualHint.SmartPropertyGrid.PropInPlaceCheckbox)(grid, "Operation").Controls.OfType(Of CheckBox)().ToList()
                                     ' The Operation row carries four check boxes in this order,
                                     ' so index 3 is Division and index 0 is Addition.
                                     Assert.Equal({"Addition", "Subtraction", "Multiplication", "Division"}, boxes.Select(Function(b) b.Text))
                                     boxes(3).Checked = True
                                     boxes(0).Checked = False
                                     Assert.Equal(QuickFactsOperationEnumerations.Division, quickFacts.Operation)
                                     ' Each of the two check box changes must raise
                                     ' OnExerciseSetGenerate once, which gives a count of 2.
                                     Assert.Equal(2, generated)
                                 End Sub)
    End Sub

    <Fact>
    Public Sub SizeAdjustmentStepsByFiveAndStaysInItsRange()
        WithGrid(Sub(grid, element)
                     ' FrameHeight is set directly and the grid is refreshed, so the Size
                     ' Adjustment row starts from 790.
                     element.Picture.FrameHeight = 790
                     grid.Refresh()
                     Dim size = Editor(Of VisualHint.SmartPropertyGrid.PropInPlaceUpDown)(grid, "Size Adjustment")
                     Dim up = Descendants(size).OfType(Of Button)().First()
                     ' One click adds 5, taking 790 to 795. The next two clicks would reach 805,
                     ' but the value stops at 800 and the box also shows 800.
                     up.PerformClick()
                     Assert.Equal(795, element.Picture.FrameHeight)
                     up.PerformClick()
                     up.PerformClick()
                     Assert.Equal(800, element.Picture.FrameHeight)
                     Assert.Equal("800", size.TextBox.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub TypedTextIsConvertedAndRefusedOutsideTheRange()
        WithGrid(Sub(grid, element)
                     Dim width = Editor(Of VisualHint.SmartPropertyGrid.PropInPlaceUpDown)(grid, "Width")
                     ' The text is put into the up-down's text box, and then the protected
                     ' Control.OnKeyDown is invoked through reflection with Enter, the path a
                     ' pressed key takes. Reflection is needed because OnKeyDown is not public.
                     Dim enter = Sub(text As String)
                                     width.TextBox.Text = text
                                     GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(width.TextBox, New Object() {New KeyEventArgs(Keys.Enter)})
                                 End Sub
                     enter("7")
                     Assert.Equal(7, element.Lines.LineWidth)
                     ' "7" is accepted as the integer 7. "11" is refused, so LineWidth stays 7 and
                     ' the box text is put back to "7".
                     enter("11")
                     Assert.Equal(7, element.Lines.LineWidth)
                     Assert.Equal("7", width.TextBox.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub PictureButtonAsksToEditWithTheRowId()
        WithGrid(Sub(grid, element)
                     Dim edited As Integer = 0
                     ' The OnEdit event argument carries the PropertyId of the row whose button
                     ' was pressed; the Picture row's id is 12.
                     AddHandler grid.OnEdit, Sub(sender, e) edited = e.PropertyId
                     Dim picture = Editor(Of VisualHint.SmartPropertyGrid.PropInPlaceButton)(grid, "Picture")
                     picture.Controls.OfType(Of Button)().First().PerformClick()
                     Assert.Equal(12, edited)
                 End Sub)
    End Sub

    <Fact>
    Public Sub CollapsedGroupsComeBackCollapsedAfterSavingTheElement()
        WithGrid(Sub(grid, element)
                     ' This collapses the row that the Children enumerator of category 1 points
                     ' at, which is the Picture group. The grid is then cleared, so the next load
                     ' has to get that state from the element rather than from existing rows.
                     grid.ExpandProperty(grid.FindProperty(1).Children, False)
                     grid.LoadProperties(Nothing)

                     Dim text As New StringWriter()
                     ' The element is written inside a wrapper Element tag into a string. This is
                     ' the same WriteElement/ReadElement pair a saved document goes through.
                     Using writer As New XmlTextWriter(text)
                         writer.WriteStartElement("Element")
                         element.WriteElement(writer)
                         writer.WriteEndElement()
                     End Using
                     Dim reopened As New TitleGroupElement
                     Dim iterator = New XPathDocument(New StringReader(text.ToString())).CreateNavigator().Select("Element")
                     ' An XPathNodeIterator from Select starts before its first match, so MoveNext
                     ' is needed before ReadElement can read from it.
                     iterator.MoveNext()
                     reopened.ReadElement(iterator)

                     ' The reopened copy must show Picture collapsed and the group after it
                     ' (Lines) still expanded. This means the collapsed state travels with the
                     ' saved element.
                     grid.LoadProperties(reopened)
                     Dim picture = grid.FindProperty(1).Children
                     Assert.Equal("Picture", picture.Property.DisplayName)
                     Assert.False(picture.Property.Expanded)
                     picture.MoveNext()
                     Assert.True(picture.Property.Expanded)
                 End Sub)
    End Sub

    <Fact>
    Public Sub CollapsedGroupsStayCollapsedAfterTheSelectionWasCleared()
        WithGrid(Sub(grid, element)
                     grid.ExpandProperty(grid.FindProperty(1).Children, False)
                     grid.LoadProperties(Nothing)
                     ' Loading a different, freshly made element in between must not reset the
                     ' collapsed Picture group of the first element.
                     grid.LoadProperties(New TitleGroupElement)
                     grid.LoadProperties(element)
                     Dim picture = grid.FindProperty(1).Children
                     Assert.False(picture.Property.Expanded)
                     picture.MoveNext()
                     Assert.True(picture.Property.Expanded)
                 End Sub)
    End Sub

    ''' <summary>
    ''' Two lines typed in the title's multi-line row reach the page as two lines (Mono's text box
    ''' separates them by LF alone, which the program's line splitting does not break at).
    ''' </summary>
    <Fact>
    Public Sub TwoLinesTypedInTheTitleRowStayTwoLines()
        ' AppSettings gets a value only if it has none yet, so settings made earlier are left in
        ' place.
        If FormWorkspace.AppSettings Is Nothing Then FormWorkspace.AppSettings = New MyApplicationSettings
        WithGrid(New TitleElement, Sub(grid, title)
                                       Dim box As TextBox = Editor(Of VisualHint.SmartPropertyGrid.PropInPlaceTextbox)(grid, "Title").TextBox
                                       ' The two lines are joined by LF alone.
                                       box.Text = "Unit 3" & vbLf & "Fractions"
                                       ' The protected OnValidating is invoked through reflection
                                       ' to commit the typed text, as leaving the box would.
                                       GetType(Control).GetMethod("OnValidating", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).Invoke(box, {New System.ComponentModel.CancelEventArgs})
                                       ' GetTextLines, given a width of 1000 and the title's font,
                                       ' must split the committed text into exactly the two typed
                                       ' lines.
                                       Assert.Equal({"Unit 3", "Fractions"}, ZallaLor.MathResourceStudio6.MyMath.Utilities.GetTextLines(title.Text, 1000, title.MyFont).Cast(Of String)())
                                   End Sub)
    End Sub

End Class
