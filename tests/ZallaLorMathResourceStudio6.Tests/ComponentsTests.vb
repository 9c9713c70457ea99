Imports System.Drawing
Imports System.Globalization
Imports System.Resources
Imports System.Threading
Imports ZallaLor.MathResourceStudio6.Components

Public Class ComponentsTests

    ''' <summary>
    ''' Runs body with the current culture set to cultureName and puts the old one back.
    ''' </summary>
    Private Shared Sub WithCulture(cultureName As String, body As Action)
        Dim previous As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo(cultureName)
        Try
            body()
        Finally
            Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Sub

    <Fact>
    Public Sub GridFontTextIsReadInTheCurrentCulture()
        WithCulture("de-DE",
            Sub()
                Dim font As Font = FontUtilities.GetFontFromPropertyString("Arial, 10,5, Bold, Italic")
                Assert.Equal(10.5F, font.Size)
                Assert.Equal(FontStyle.Bold Or FontStyle.Italic, font.Style)
                Assert.Null(FontUtilities.GetFontFromPropertyString("Arial, big, Bold"))
            End Sub)
    End Sub

    <Fact>
    Public Sub SavedFontTextReadsBackInAnyCulture()
        Dim saved As String = Nothing
        WithCulture("de-DE", Sub() saved = FontUtilities.GetStringFromFont(New Font(FontFamily.GenericSansSerif, 10.5F, FontStyle.Italic)))
        WithCulture("en-US",
            Sub()
                Dim font As Font = FontUtilities.GetFontFromString(saved)
                Assert.Equal(10.5F, font.Size)
                Assert.Equal(FontStyle.Italic, font.Style)
            End Sub)
    End Sub

    <Fact>
    Public Sub LinesAreFoundByKeyAndClonedApart()
        Dim lines As New XLineCollection
        Dim divider As New XLine With {.X1 = 10, .X2 = 50}
        lines.Add(New XLine, "answerLine")
        lines.Add(divider, "divider")
        Assert.Same(divider, lines("divider"))
        Assert.Null(lines("missing"))

        Dim copy As XLineCollection = CType(lines.Clone(), XLineCollection)
        copy("divider").X1 = 99
        Assert.Equal(10, lines("divider").X1)
        Assert.Equal("divider", copy(1).Key)
    End Sub

    <Fact>
    Public Sub ResourcesAreEmbeddedUnderTheNameTheDesignerReads()
        Dim manager As New ResourceManager("ZallaLor.MathResourceStudio6.Resources", GetType(XLine).Assembly)
        ' XFractionLabel treats a part whose text is this symbol as absent.
        Assert.Equal("#", manager.GetString("SymbolNumber"))
        Assert.IsType(Of Bitmap)(manager.GetObject("BadImage"))
    End Sub

End Class
