Imports System.Drawing.Text
Imports System.Globalization

''' <summary>
''' Fonts that are sure to exist on the machine, and the font text the property grid shows
''' ("Name, Size, Style", e.g. "Arial, 12, Bold, Italic").
''' </summary>
Public Module FontUtilities

    ''' <summary>
    ''' Families tried in order for a sans-serif or serif font with regular, bold and italic.
    ''' </summary>
    Private ReadOnly SansSerifFamilies As String() = {"Arial", "Liberation Sans", "DejaVu Sans", "Microsoft Sans Serif"}
    Private ReadOnly SerifFamilies As String() = {"Times New Roman", "Liberation Serif", "DejaVu Serif"}

    Private Function IsInstalled(ByVal familyName As String) As Boolean
        Using installed As New InstalledFontCollection
            For Each family As FontFamily In installed.Families
                If String.Equals(family.Name, familyName, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Found once, on first use.
    ''' </summary>
    Private _sansSerifFamily As FontFamily
    Private _serifFamily As FontFamily

    Private Function GetSansSerifFamily() As FontFamily
        If _sansSerifFamily Is Nothing Then _sansSerifFamily = GetFullStyleFamily(SansSerifFamilies, FontFamily.GenericSansSerif)
        Return _sansSerifFamily
    End Function

    Private Function GetSerifFamily() As FontFamily
        If _serifFamily Is Nothing Then _serifFamily = GetFullStyleFamily(SerifFamilies, FontFamily.GenericSerif)
        Return _serifFamily
    End Function

    Private Function GetFullStyleFamily(ByVal candidates As String(), ByVal fallback As FontFamily) As FontFamily
        For Each familyName As String In candidates
            If IsInstalled(familyName) Then
                Dim family As New FontFamily(familyName)
                If family.IsStyleAvailable(FontStyle.Regular) AndAlso family.IsStyleAvailable(FontStyle.Bold) AndAlso family.IsStyleAvailable(FontStyle.Italic) Then Return family
            End If
        Next
        Return fallback
    End Function

    ''' <summary>
    ''' A regular sans-serif font of the given size, from a family that also has bold and italic.
    ''' </summary>
    Public Function GetFullStyleSansSerifFont(ByVal size As Single) As Font
        Return New Font(GetSansSerifFamily(), size, FontStyle.Regular)
    End Function

    Public Function GetFullStyleSerifFont(ByVal size As Single, ByVal style As FontStyle) As Font
        Return New Font(GetSerifFamily(), size, style)
    End Function

    ''' <summary>
    ''' The named font, or a full-style sans-serif font of that size and style when the family is
    ''' not installed.
    ''' </summary>
    Public Function GetSafeFont(ByVal familyName As String, ByVal size As Single, ByVal style As FontStyle) As Font
        If IsInstalled(familyName) Then Return New Font(familyName, size, style)
        Return New Font(GetSansSerifFamily(), size, style)
    End Function

    Public Function GetFontClone(ByVal font As Font) As Font
        If font Is Nothing Then Return Nothing
        Return New Font(font.FontFamily, font.Size, font.Style, font.Unit)
    End Function

    ''' <summary>
    ''' The line height of the font in page units.
    ''' </summary>
    Public Function GetFontHeight(ByVal font As Font) As Integer
        If font Is Nothing Then Return 0
        Return font.Height
    End Function

    Public Function FontHasItalic(ByVal familyName As String) As Boolean
        If Not IsInstalled(familyName) Then Return False
        Using family As New FontFamily(familyName)
            Return family.IsStyleAvailable(FontStyle.Italic)
        End Using
    End Function

    ''' <summary>
    ''' Reads "Name, Size, Style" as the grid writes it: the size in the current culture and the
    ''' style as FontStyle names, which may themselves be comma-separated ("Bold, Italic").
    ''' Returns Nothing when the text does not read as a font.
    ''' </summary>
    Public Function GetFontFromPropertyString(ByVal propertyString As String) As Font
        Return ParseFontString(propertyString, CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' The text a font is saved as in XML files: "Name, Size, Style" with the size in the
    ''' invariant culture, e.g. "Arial, 10.5, Bold, Italic". String.Empty for Nothing.
    ''' </summary>
    Public Function GetStringFromFont(ByVal font As Font) As String
        If font Is Nothing Then Return String.Empty
        Return font.Name & ", " & font.Size.ToString(CultureInfo.InvariantCulture) & ", " & font.Style.ToString
    End Function

    ''' <summary>
    ''' Reads what GetStringFromFont wrote; Nothing when the text does not read as a font.
    ''' </summary>
    Public Function GetFontFromString(ByVal fontString As String) As Font
        Return ParseFontString(fontString, CultureInfo.InvariantCulture)
    End Function

    Private Function ParseFontString(ByVal fontString As String, ByVal culture As CultureInfo) As Font
        If String.IsNullOrEmpty(fontString) Then Return Nothing
        Dim parts As String() = fontString.Split(New String() {", "}, StringSplitOptions.None)
        If parts.Length < 3 OrElse parts(0).Trim = String.Empty Then Return Nothing
        Dim size As Single
        If Not Single.TryParse(parts(1).Trim, NumberStyles.Float, culture, size) OrElse size <= 0 Then Return Nothing
        Dim style As FontStyle
        If Not [Enum].TryParse(String.Join(", ", parts, 2, parts.Length - 2), True, style) Then Return Nothing
        Return New Font(parts(0).Trim, size, style)
    End Function

    ''' <summary>
    ''' The colour for text on the program's dialogs.
    ''' </summary>
    Public Function GetTextStyleColor() As Color
        Return SystemColors.ControlText
    End Function

End Module
