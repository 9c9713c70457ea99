Imports System.Drawing
Imports System.Globalization
Imports System.Resources
Imports System.Threading
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MySystem

''' <summary>
''' The tests run against the component classes directly. Only the rich-label test needs a running
''' workspace.
''' </summary>
Public Class ComponentsTests

    ''' <summary>
    ''' Runs body with the current culture set to cultureName and puts the old one back.
    ''' </summary>
    Friend Shared Sub WithCulture(cultureName As String, body As Action)
        Dim previous As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' The Finally block restores the old culture even when an assertion inside body throws.
        ' Without it, a de-DE culture could leak into later tests on the same thread.
        Thread.CurrentThread.CurrentCulture = New CultureInfo(cultureName)
        Try
            body()
        Finally
            Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Sub

    <Fact>
    Public Sub GridFontTextIsReadInTheCurrentCulture()
        ' In de-DE the comma is the decimal separator, so the size part "10,5" must come out as
        ' 10.5 even though commas also separate the parts.
        WithCulture("de-DE",
            Sub()
                Dim font As Font = FontUtilities.GetFontFromPropertyString("Arial, 10,5, Bold, Italic")
                Assert.Equal(10.5F, font.Size)
                Assert.Equal(FontStyle.Bold Or FontStyle.Italic, font.Style)
                ' A size that is not a number gives Nothing rather than an exception.
                Assert.Null(FontUtilities.GetFontFromPropertyString("Arial, big, Bold"))
            End Sub)
    End Sub

    <Fact>
    Public Sub SavedFontTextReadsBackInAnyCulture()
        Dim saved As String = Nothing
        ' Writing in de-DE and reading in en-US checks that the saved text does not depend on the
        ' culture that wrote it.
        WithCulture("de-DE", Sub() saved = FontUtilities.GetStringFromFont(New Font(FontFamily.GenericSansSerif, 10.5F, FontStyle.Italic)))
        WithCulture("en-US",
            Sub()
                Dim font As Font = FontUtilities.GetFontFromString(saved)
                Assert.Equal(10.5F, font.Size)
                Assert.Equal(FontStyle.Italic, font.Style)
            End Sub)
    End Sub

    <Fact>
    Public Sub ResourcesAreEmbeddedUnderTheNameTheDesignerReads()
        ' If the base name differs from the embedded manifest name in XLabel's assembly,
        ' ResourceManager throws MissingManifestResourceException instead of finding these
        ' entries.
        Dim manager As New ResourceManager("ZallaLor.MathResourceStudio6.Resources", GetType(XLabel).Assembly)
        ' XFractionLabel treats a part whose text is this symbol as absent.
        Assert.Equal("#", manager.GetString("SymbolNumber"))
        Assert.IsType(Of Bitmap)(manager.GetObject("BadImage"))
    End Sub

    ''' <summary>
    ''' Scans every pixel with GetPixel and counts those the predicate accepts.
    ''' </summary>
    Friend Shared Function CountPixels(bitmap As Bitmap, wanted As Func(Of Color, Boolean)) As Integer
        Dim count As Integer
        For x As Integer = 0 To bitmap.Width - 1
            For y As Integer = 0 To bitmap.Height - 1
                If wanted(bitmap.GetPixel(x, y)) Then count += 1
            Next
        Next
        Return count
    End Function

    <Fact>
    Public Sub HiddenAnswerShowsOnlyOnTheKey()
        Dim answer As New XLabel With {.Text = "88", .Font = New Font(FontFamily.GenericSansSerif, 14), .Color = Color.Black, .KeyColor = Color.Red, .Left = 10, .Top = 10}
        answer.CalculateDimensions()
        ' A red pixel is R above 180 with G and B below 90, so pure red (255, 0, 0) counts. Pure
        ' black counts as dark.
        Dim isRed As Func(Of Color, Boolean) = Function(c) c.R > 180 AndAlso c.G < 90 AndAlso c.B < 90
        Dim isDark As Func(Of Color, Boolean) = Function(c) c.R < 90 AndAlso c.G < 90 AndAlso c.B < 90
        ' Red pixels must appear only in the pass that draws the key. The dark-pixel check must
        ' hold in both passes, so the blank is drawn either way.
        For Each drawKey As Boolean In {False, True}
            Using bitmap As New Bitmap(100, 60), graphics As Graphics = Graphics.FromImage(bitmap), format As New StringFormat(StringFormat.GenericDefault)
                graphics.Clear(Color.White)
                ' Style 2 underlines the blank the student fills in.
                answer.DrawHiddenValue(graphics, 0, 0, 1, format, 2, drawKey, Color.Black, False)
                Assert.Equal(drawKey, CountPixels(bitmap, isRed) > 0)
                Assert.True(CountPixels(bitmap, isDark) >= answer.Width - 1)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub WrappedLabelIsAsTallAsItsLines()
        Dim problem As New XLabel With {.Text = "Sam has 12 apples and gives 5 of them to Ann. How many apples does Sam have left?", .Font = New Font(FontFamily.GenericSansSerif, 12)}
        problem.CalculateDimensions()
        Dim oneLine As Integer = problem.Height
        ' Integer division quarters the single-line width. For example, a width of 403 becomes
        ' 100.
        problem.Width = problem.Width \ 4
        Dim wrapped As Integer = problem.CalculateHeight()
        ' CalculateHeight both returns the new height and stores it in Height.
        Assert.Equal(wrapped, problem.Height)
        Assert.True(wrapped >= 3 * oneLine)
    End Sub

    ''' <summary>
    ''' A "}}" before the marked "{{...}}" range must not stop the text being broken into lines.
    ''' </summary>
    <Fact>
    Public Sub RichLabelWithClosingBracesBeforeItsMarkedRangeIsLaidOut()
        Dim workspace As FormWorkspace = NumberFactsRuleTests.StartWorkspace()
        Try
            Dim label As New XRichLabel With {.Text = "Sam said }} and {{wrote}} it."}
            ' A RichTextBox turns the plain text into RTF, so the label gets real RTF to lay out.
            Using box As New Windows.Forms.RichTextBox With {.Text = label.Text}
                label.Rtf = box.Rtf
            End Using
            label.CreateRichTextLines(400, False, False)
            ' The label takes the width only once its lines are made.
            Assert.Equal(400, label.Width)
        Finally
            workspace.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub LabelsAreFoundByKeyAndClonedApart()
        Dim labels As New XLabelCollection
        labels.Add(New XLabel With {.Text = "7"}, "value1")
        labels.Add(New XLabel With {.Text = "?"}, "answer")
        ' Changing the copy must leave the original's label unchanged. copy(1) is the "answer"
        ' label because the index follows the order of adding.
        Dim copy As XLabelCollection = CType(labels.Clone(), XLabelCollection)
        copy("answer").Text = "9"
        Assert.Equal("?", labels("answer").Text)
        Assert.Equal("9", copy(1).Text)
    End Sub

    <Fact>
    Public Sub PictureKeepsItsProportionsAndReadsBackWhatItWrote()
        ' At 150 dpi, 300 by 150 pixels is 2 by 1 inches. The expected display size of 200 by 100
        ' is 100 units per inch.
        Using image As New Bitmap(300, 150)
            image.SetResolution(150, 150)
            Dim picture As New HqPicture With {.Image = image}
            picture.SetImageDisplayDimensions()
            Assert.Equal(200, picture.DisplayWidth)
            Assert.Equal(100, picture.DisplayHeight)
            ' The 2:1 ratio is kept: width 50 gives height 25, and height 50 gives width 100.
            picture.SetDisplayDimensionsForWidth(50)
            Assert.Equal(25, picture.DisplayHeight)
            picture.SetDisplayDimensionsForHeight(50)
            Assert.Equal(100, picture.DisplayWidth)

            Dim sw As New IO.StringWriter()
            Dim writer As New XmlTextWriter(sw)
            picture.WriteXml(writer)
            writer.Flush()
            ' Select("*") yields the root element. MoveNext places the iterator on it before
            ' ReadXml reads it.
            Dim iterator As XPathNodeIterator = New XPathDocument(New IO.StringReader(sw.ToString())).CreateNavigator().Select("*")
            iterator.MoveNext()
            Dim readBack As New HqPicture
            readBack.ReadXml(iterator)
            Assert.Equal(300, readBack.Image.Width)
            ' The read-back keeps the last display size (100 by 50) and the image's own 300-pixel
            ' width.
            Assert.Equal(100, readBack.DisplayWidth)
            Assert.Equal(50, readBack.DisplayHeight)
        End Using
    End Sub

    <Fact>
    Public Sub HintsTurnOnTheChosenShareOfCells()
        Dim hints As New Hints
        ' A quarter of 20 cells is 5 active hints.
        hints.GetRandomHints(20, HintsEnumeration.Percent25)
        Assert.Equal(20, hints.Items.Count)
        Assert.Equal(5, hints.Items.Where(Function(h) h.Active).Count())

        ' Even with None, counting hints turn on exactly one cell, the first.
        hints.GetRandomCountingHints(10, HintsEnumeration.None)
        Assert.True(hints.Items(0).Active)
        Assert.Equal(1, hints.Items.Where(Function(h) h.Active).Count())
    End Sub

End Class
