' Text helpers for the program's labels and strings: removing characters, measuring text,
' replacing tag codes in XLabel text, changing letter case, and writing small numbers as English
' words. Every measuring function draws on one Graphics object held by the module and sets its
' rendering options before each measurement; any option a function leaves unset keeps the value
' from the previous call. The routines that replace tags in labels often recompute each label's
' width with GetBufferedStringWidth afterwards. InsertPageNumber also moves the label to match its
' alignment. The date routines use StripSpaces, and SmallNumToWord and GetFraction build on the
' recursive NumberToWords.
Option Strict On
Option Explicit On

Imports System.Drawing.Text
Imports ZallaLor.MathResourceStudio6.Components
Imports System.Text.RegularExpressions

Friend Module StringUtilities
  ''' <summary>
  ''' The TextBox only supplies a Graphics to measure with. It is created once, when the module is
  ''' first used, and is shared by every measuring call.
  ''' </summary>
  Private MyTextBox As New TextBox
  Private MyGraphics As Drawing.Graphics = MyTextBox.CreateGraphics()

#Region " Getting Rid of Extra Characters "
  ''' <summary>Removes spaces from a string</summary>
  Public Function StripSpaces(ByVal myString As String) As String
    ' string that we want to remove spaces from
    ' e.g. "5 6 + 3 4 =" becomes "56+34="
    Dim stringToMatch As String = String.Empty

    ' Only character 32 is removed, so tabs and line breaks are kept. The result is built one
    ' character at a time, and a Nothing argument throws when Length is read.
    For i As Int32 = 0 To myString.Length - 1
      If myString.Substring(i, 1) <> Chr(32) Then
        stringToMatch &= myString.Substring(i, 1)
      End If
    Next

    Return stringToMatch
  End Function

  ''' <summary>Removes all tab charaters from a string</summary>
  Public Function StripTabs(ByVal myString As String) As String
    Dim stringToMatch As String = String.Empty

    For i As Int32 = 0 To myString.Length - 1
      If myString.Substring(i, 1) <> Chr(9) Then
        stringToMatch &= myString.Substring(i, 1)
      End If
    Next

    Return stringToMatch
  End Function

  ''' <summary>Removes line feeds and returns from a string</summary>
  Public Function StripLineReturnsFeeds(ByVal myString As String) As String
    Dim stringToMatch As String = String.Empty

    For i As Int32 = 0 To myString.Length - 1
      If myString.Substring(i, 1) <> Chr(10) AndAlso _
         myString.Substring(i, 1) <> Chr(13) Then
        stringToMatch &= myString.Substring(i, 1)
      End If
    Next

    Return stringToMatch
  End Function

  ''' <summary>
  ''' Removes every character that is not an ASCII letter or digit, including spaces and
  ''' punctuation. For example, "x_1 + 2" becomes "x12".
  ''' </summary>
  Public Function StripControlCharacters(ByVal value As String) As String
    Dim regex As System.Text.RegularExpressions.Regex = _
    New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9]")
    Return regex.Replace(value, "")
  End Function


#End Region

#Region " Getting Dimensions "

  ''' <summary>
  ''' Returns 0 for a missing font. It measures from the origin with no width limit and rounds the
  ''' height with CInt.
  ''' </summary>
  Public Function GetSingleLineStringHeight(ByVal strText As String, ByVal objFont As Font) As Int32
    Dim rectfText As SizeF

    If objFont Is Nothing Then Return 0

    Dim ORIGIN As New PointF(0.0F, 0.0F)

    Dim stringFormat As StringFormat
    stringFormat = StringFormat.GenericDefault
    stringFormat.Alignment = StringAlignment.Near
    stringFormat.LineAlignment = StringAlignment.Near

    MyGraphics.TextRenderingHint = TextRenderingHint.AntiAlias
    ' If MeasureString throws an ArgumentException, rectfText keeps its default size, so the
    ' function returns 0.
    Try
      rectfText = MyGraphics.MeasureString(strText, objFont, ORIGIN, stringFormat)
    Catch ex As ArgumentException

    End Try

    stringFormat.Dispose()

    ' This function sets only the text rendering hint. SmoothingMode stays at whatever the
    ' previous measuring call set.
    Return CInt(rectfText.Height)

  End Function

  ''' <summary>
  ''' Measures text wrapped to intWidth. There is no check for a missing font and no catch, so
  ''' errors from MeasureString reach the caller.
  ''' </summary>
  Public Function GetStringHeight(ByVal strText As String, ByVal objFont As Font, ByVal intWidth As Int32) As Int32

    Dim rectfText As SizeF

    Dim stringFormat As StringFormat
    stringFormat = StringFormat.GenericDefault

    ' These settings persist on the shared Graphics and affect later calls that do not reset them.
    MyGraphics.TextRenderingHint = TextRenderingHint.SystemDefault
    MyGraphics.SmoothingMode = Drawing2D.SmoothingMode.Default

    rectfText = MyGraphics.MeasureString(strText, objFont, intWidth, stringFormat)
    Dim myHeight As Int32 = CInt(rectfText.Height)

    stringFormat.Dispose()

    Return myHeight
  End Function

  ''' <summary>
  ''' Measures unwrapped text, passing 0 as the width and using NoClip. Like the other measuring
  ''' functions, it returns 0 for a missing font or for a swallowed ArgumentException.
  ''' </summary>
  Public Function GetNonBufferedStringWidth(ByVal strText As String, ByVal objFont As Font) As Int32

    Dim rectfText As SizeF

    If objFont Is Nothing Then Return 0

    Dim stringFormat As StringFormat
    stringFormat = StringFormat.GenericDefault
    stringFormat.FormatFlags = StringFormatFlags.NoClip
    stringFormat.Alignment = StringAlignment.Near
    stringFormat.LineAlignment = StringAlignment.Near

    MyGraphics.TextRenderingHint = TextRenderingHint.AntiAlias
    MyGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

    Try
      rectfText = MyGraphics.MeasureString(strText, objFont, 0, stringFormat)
    Catch ex As ArgumentException

    End Try
    stringFormat.Dispose()

    Return CInt(rectfText.Width)

  End Function

  ''' <summary>
  ''' The typographic format leaves out the extra padding of the default format. The Single width is
  ''' returned unrounded, for callers that position text at fractions of a pixel.
  ''' </summary>
  Public Function GetNonBufferedStringWidthAsSingle(ByVal strText As String, ByVal objFont As Font) As Single

    Dim rectfText As SizeF

    If objFont Is Nothing Then Return 0

    Dim stringFormat As StringFormat
    stringFormat = StringFormat.GenericTypographic
    stringFormat.FormatFlags = StringFormatFlags.NoClip
    stringFormat.Alignment = StringAlignment.Near
    stringFormat.LineAlignment = StringAlignment.Near

    MyGraphics.TextRenderingHint = TextRenderingHint.AntiAlias

    Try
      rectfText = MyGraphics.MeasureString(strText, objFont, 0, stringFormat)
    Catch ex As ArgumentException

    End Try
    stringFormat.Dispose()

    Return rectfText.Width

  End Function

  ''' <summary>
  ''' Adds 3.2% to the measured width and then rounds. For example, 250.0 plus 8.0 gives 258. The
  ''' Finally block disposes the format even after the Return inside the Try.
  ''' </summary>
  Public Function GetBufferedStringWidth(ByVal strText As String, ByVal objFont As Font) As Decimal

    Dim rectfText As SizeF

    If objFont Is Nothing Then Return 0

    Dim stringFormat As StringFormat = Nothing

    Try

      stringFormat = StringFormat.GenericDefault
      stringFormat.FormatFlags = StringFormatFlags.NoClip
      stringFormat.Alignment = StringAlignment.Near
      stringFormat.LineAlignment = StringAlignment.Near

      MyGraphics.TextRenderingHint = TextRenderingHint.AntiAlias
      MyGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

      Try
        rectfText = MyGraphics.MeasureString(strText, objFont, 0, stringFormat)
      Catch ex As ArgumentException

      End Try

      Dim myOffset As Single = CSng(rectfText.Width * 0.032)

      ' CInt rounds to the nearest whole number, with ties going to the even number. For example,
      ' 103.2 becomes 103.
      Return New Decimal(CInt(rectfText.Width + myOffset))

    Finally
      If Not stringFormat Is Nothing Then
        stringFormat.Dispose()
      End If
    End Try
  End Function

#End Region

#Region " Date Insert "

  ''' <summary>
  ''' For each label, finds the first code of the form "&lt;d...&gt;" (case does not matter) and
  ''' replaces it with today's date, shifted by an optional "+n" days.
  ''' </summary>
  Public Sub InsertDate(ByVal labels As XLabelCollection)
    Dim codeString As String = String.Empty
    Dim dateCodeToMatch As String = String.Empty
    Dim offsetToMatch As Int32
    Dim retrievedDate As Date
    Dim match As Match
    Dim beginToMatch As String = String.Empty
    Dim dateToShow As String = String.Empty

    For Each xLabel As XLabel In labels

      ' The lazy ".*?" stops at the first ">", so only the first code in a label is handled.
      ' Later, different codes stay as they are.
      match = Regex.Match(xLabel.Text, "\<d.*?\>", RegexOptions.IgnoreCase)
      If match.Success Then

        codeString = match.Value
        ' Spaces are removed before the code is parsed, so "<d + 10>" is read as "<d+10>". Here
        ' Substring(3, Length - 4) is "10", which moves the date ten days ahead.
        dateCodeToMatch = StripSpaces(codeString)

        offsetToMatch = 0
        If dateCodeToMatch.Substring(2, 1) = "+" Then
          ' If the text after "+" is not a number, TryParse leaves the offset at 0, so today's
          ' date is shown.
          Integer.TryParse(dateCodeToMatch.Substring(3, dateCodeToMatch.Length - 4), offsetToMatch)
        End If

        retrievedDate = Now.Date.AddDays(offsetToMatch)

        ' The character after "<" is always "d" or "D" because of the pattern. It becomes a
        ' standard date format: "d" gives the short date and "D" gives the long date, both in the
        ' current culture.
        beginToMatch = dateCodeToMatch.Substring(1, 1)

        dateToShow = retrievedDate.ToString(beginToMatch, Globalization.CultureInfo.CurrentCulture)

        ' The replacement looks for the original code with its spaces, so every identical copy of
        ' that code in the label is replaced.
        xLabel.Text = xLabel.Text.Replace(codeString, dateToShow)

      End If
    Next
  End Sub

  ''' <summary>
  ''' Uses the same date-code rules as the label overload, applied to one string, and returns it.
  ''' </summary>
  Public Function InsertDate(ByVal myText As String) As String
    Dim codeString As String = String.Empty
    Dim dateCodeToMatch As String = String.Empty
    Dim offsetToMatch As Int32
    Dim retrievedDate As Date
    Dim match As Match
    Dim beginToMatch As String = String.Empty
    Dim dateToShow As String = String.Empty

    match = Regex.Match(myText, "\<d.*?\>", RegexOptions.IgnoreCase)
    If match.Success Then

      codeString = match.Value
      dateCodeToMatch = StripSpaces(codeString)

      offsetToMatch = 0
      If dateCodeToMatch.Substring(2, 1) = "+" Then
        Integer.TryParse(dateCodeToMatch.Substring(3, dateCodeToMatch.Length - 4), offsetToMatch)
      End If

      retrievedDate = Now.Date.AddDays(offsetToMatch)

      beginToMatch = dateCodeToMatch.Substring(1, 1)

      dateToShow = retrievedDate.ToString(beginToMatch, Globalization.CultureInfo.CurrentCulture)

      myText = myText.Replace(codeString, dateToShow)

    End If

    Return myText

  End Function

#End Region

#Region " Page Number Insert "

  ''' <summary>
  ''' Replaces "&lt;P&gt;" (case does not matter) with the page number. It then remeasures every
  ''' label, whether or not it contained the code, and sets Left from the alignment.
  ''' </summary>
  Public Sub InsertPageNumber(ByVal pageNumber As Int32, ByVal labels As XLabelCollection, ByVal innerPageLeft As Int32, ByVal innerPageWidth As Int32)

    Dim myPageCode As String = "<P>"

    For Each myLabel As XLabel In labels

      myLabel.Text = Regex.Replace(myLabel.Text, myPageCode, CStr(pageNumber), RegexOptions.IgnoreCase)

      ' update the width...
      myLabel.Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(myLabel.Text, myLabel.Font))

      ' and adjust its horizontal position if it is anchored to the main ruler
      Select Case myLabel.Alignment
        Case StringAlignment.Near
          myLabel.Left = innerPageLeft
        Case StringAlignment.Center
          ' The gap is split with integer division. For example, with left 50, inner width 500 and
          ' label width 100, Left becomes 50 + 400 \ 2 = 250. With Far alignment it would be 450.
          myLabel.Left = innerPageLeft + (innerPageWidth - myLabel.Width) \ 2
        Case StringAlignment.Far
          myLabel.Left = innerPageLeft + innerPageWidth - myLabel.Width
      End Select

    Next

  End Sub

#End Region

#Region " Mark Insert "

  Public Sub InsertMarks(ByVal totalMarks As String, ByVal labels As XLabelCollection)

    Dim myPageCode As String = "<M>"

    For Each myLabel As XLabel In labels
      ' totalMarks is passed straight in as a regex replacement pattern, so a "$" in it is read as
      ' a substitution token.
      myLabel.Text = Regex.Replace(myLabel.Text, myPageCode, totalMarks, RegexOptions.IgnoreCase)
      ' update the width...
      myLabel.Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(myLabel.Text, myLabel.Font))
    Next

  End Sub

#End Region

#Region " Version Insert "

  Public Sub InsertVersion(ByVal version As String, ByVal labels As XLabelCollection)

    Dim myPageCode As String = "<V>"

    For Each myLabel As XLabel In labels
      myLabel.Text = Regex.Replace(myLabel.Text, myPageCode, version, RegexOptions.IgnoreCase)
      ' update the width...
      myLabel.Width = Convert.ToInt32(StringUtilities.GetBufferedStringWidth(myLabel.Text, myLabel.Font))
    Next

  End Sub

#End Region

#Region " File Name Insert "

  ''' <summary>
  ''' This call has no IgnoreCase, so "&lt;F&gt;" and "&lt;f&gt;" are separate codes: the first
  ''' takes the path and the second takes the file name. Label widths are not recomputed here.
  ''' </summary>
  Public Sub InsertFileName(ByVal myFilePath As String, ByVal myFileName As String, ByVal labels As XLabelCollection)

    Dim searchCodeFilePath As String = "<F>"
    Dim searchCodeFileName As String = "<f>"

    For Each myLabel As XLabel In labels
      ' "$" is doubled so that paths containing "$" appear literally and are not read as
      ' replacement tokens.
      myLabel.Text = Regex.Replace(myLabel.Text, searchCodeFilePath, myFilePath.Replace("$", "$$"))
      myLabel.Text = Regex.Replace(myLabel.Text, searchCodeFileName, myFileName.Replace("$", "$$"))
    Next

  End Sub

#End Region

#Region " Letter Case Change "

  ''' <summary>
  ''' Nothing and empty strings come back unchanged. Otherwise only the first character is
  ''' uppercased in the current culture, so "abc" becomes "Abc".
  ''' </summary>
  Public Function CapFirstChar(ByVal text As String) As String
    If text Is Nothing Then Return text
    If text = String.Empty Then Return text

    Dim firstChar As String = String.Empty
    Dim rest As String = String.Empty

    firstChar = text.Substring(0, 1).ToUpper(Globalization.CultureInfo.CurrentCulture)
    rest = text.Substring(1)

    Return firstChar + rest
  End Function

  ''' <summary>
  ''' Uppercases the first character and the first non-space character after each ".", "!" or "?".
  ''' It never lowercases anything, so "hi. there!ok" becomes "Hi. There!Ok". A Nothing argument
  ''' throws.
  ''' </summary>
  Public Function CapitalizeText(ByVal text As String) As String

    Dim charactertoAdd As String = String.Empty
    Dim FinalToReturn As String = String.Empty
    Dim blnCapitalize As Boolean

    For myCharLoc As Int32 = 0 To text.Length - 1
      charactertoAdd = text.Substring(myCharLoc, 1)
      If myCharLoc = 0 Then charactertoAdd = charactertoAdd.ToUpper

      If blnCapitalize Then
        If charactertoAdd <> Chr(32) Then
          charactertoAdd = charactertoAdd.ToUpper
          blnCapitalize = False
        End If
      End If

      ' This check comes after the capitalize step, so in "..a" the second "." clears the flag and
      ' then sets it again, and "a" is still uppercased.
      If charactertoAdd = "." OrElse _
         charactertoAdd = "!" OrElse _
         charactertoAdd = "?" Then
        blnCapitalize = True
      End If

      FinalToReturn = FinalToReturn & charactertoAdd

    Next

    Return FinalToReturn
  End Function

#End Region

#Region " Numbers To Words "

  ''' <summary>
  ''' Only -9 to 9 become words. Because NumberToWords returns an empty string for 0 and digits for
  ''' negatives, 0 gives "", -3 gives "-3", 7 gives "seven", and 12 gives "12".
  ''' </summary>
  Function SmallNumToWord(ByVal number As Int32) As String

    Select Case number
      Case -9 To 9
        Return Trim(NumberToWords(number))
      Case Else
        Return CStr(number)
    End Select

  End Function

  Function TimePluralityHours(ByVal value As Int32) As String
    If value = 1 Then
      Return "hour"
    Else
      Return "hours"
    End If
  End Function

  Function TimePluralityYears(ByVal value As Int32) As String
    If value = 1 Then
      Return "year"
    Else
      Return "years"
    End If
  End Function

  ''' <summary>
  ''' Builds words recursively, and every word ends with a trailing space. For example, 342 gives
  ''' "three " + "hundred " + "forty-" + "two ", which is "three hundred forty-two ". Numbers below
  ''' 0 or above 999999 come back as digits.
  ''' </summary>
  Function NumberToWords(ByVal number As Int32) As String
    Select Case number
      Case 0
        Return String.Empty 'What are you trying to do?-that is sick
      Case 1 To 19
        Dim ones() As String = {"one", "two", "three", "four", "five",
                            "six", "seven", "eight", "nine", "ten",
                            "eleven", "twelve", "thirteen", "fourteen", "fifteen",
                            "sixteen", "seventeen", "eighteen", "nineteen"}
        Return ones(number - 1) & " "
      Case 20 To 99
        Dim tens() As String = {"twenty", "thirty", "forty", "fifty", "sixty",
                                "seventy", "eighty", "ninety"}
        ' Separate with dash in case it has a child
        Dim tensColumn As Int32 = CInt(Fix(number / 10)) - 2
        Dim stringToAddRange As String = CStr(number)
        Dim toAddRange As String = String.Empty
        If stringToAddRange.Substring(1, 1) <> "0" Then
          toAddRange = "-"
        Else
          toAddRange = " "
        End If

        Return tens(tensColumn) & toAddRange & _
            NumberToWords(number Mod 10)
      Case 100 To 999
        Return NumberToWords(number \ 100) & "hundred " & _
            NumberToWords(number Mod 100)
      Case 1000 To 999999
        Return NumberToWords(number \ 1000) & "thousand " & _
            NumberToWords(number Mod 1000)
    End Select

    Return CStr(number)

  End Function

  ''' <summary>Get the appropriate fraction by denominator</summary>
  '''  <param name="numerator">number for which to find a fraction</param>
  '''  <param name="denominator">number for which to find a fraction</param>
  Function GetFraction(ByVal numerator As Int32, ByVal denominator As Int32, Optional ByVal blnLeadUpperCase As Boolean = False) As String
    Dim fractionToAddS As String = String.Empty

    Dim firstWord As String = String.Empty

    Select Case denominator
      Case 2
        fractionToAddS = "-half"
      Case 3
        fractionToAddS = "-third"
      Case 4
        fractionToAddS = "-fourth"
      Case 5
        fractionToAddS = "-fifth"
      Case Else
    End Select

    If numerator > 1 AndAlso fractionToAddS <> String.Empty Then
      fractionToAddS &= "s"
    End If

    firstWord = Trim(NumberToWords(numerator))

    If blnLeadUpperCase Then
      Return CapFirstChar(firstWord) & fractionToAddS
    Else
      Return firstWord & fractionToAddS
    End If

  End Function

#End Region

#Region " Determine whether certain strings have letters "

  ''' <summary>
  ''' Returns True at the first character that is not white space, a separator, punctuation or a
  ''' number. Math symbols therefore count, so "5+3" returns True. An empty string returns False.
  ''' </summary>
  Public Function HasLetters(ByVal text As String) As Boolean
    Dim myChar As String = String.Empty

    For ict As Int32 = 0 To text.Length - 1
      myChar = text.Substring(ict, 1)
      If Char.IsWhiteSpace(myChar, 0) OrElse Char.IsSeparator(myChar, 0) OrElse Char.IsPunctuation(myChar, 0) Then
        ' do nothing
      ElseIf Char.IsNumber(myChar, 0) OrElse Char.IsDigit(myChar, 0) Then
        ' also do nothing
      Else
        Return True
      End If
    Next

    Return False

  End Function

#End Region

#Region " Determine whether text labels contain special codes for filename and workbook version "

  ''' <summary>
  ''' IgnoreCase means "&lt;f&gt;", the file-name code, also counts here, even though InsertFileName
  ''' treats "&lt;F&gt;" and "&lt;f&gt;" as different codes.
  ''' </summary>
  Public Function HasFileTag(ByVal labels As XLabelCollection) As Boolean

    Dim searchCodeFilePath As String = "<F>"

    For Each myLabel As XLabel In labels
      Dim match As Match = Regex.Match(myLabel.Text, searchCodeFilePath, RegexOptions.IgnoreCase)
      If match Is Nothing OrElse (Not match.Success) Then
        ' keep going
      Else
        Return True
      End If
    Next

    Return False

  End Function

  ''' <summary>
  ''' Returns True as soon as any label contains "&lt;V&gt;" or "&lt;v&gt;", the same code that
  ''' InsertVersion replaces.
  ''' </summary>
  Public Function HasVersionTag(ByVal labels As XLabelCollection) As Boolean

    Dim searchCodeVersion As String = "<V>"

    For Each myLabel As XLabel In labels
      Dim match As Match = Regex.Match(myLabel.Text, searchCodeVersion, RegexOptions.IgnoreCase)
      If match Is Nothing OrElse (Not match.Success) Then
        ' keep going
      Else
        Return True
      End If
    Next

    Return False

  End Function

#End Region

End Module
