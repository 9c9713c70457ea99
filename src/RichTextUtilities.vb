Option Explicit On
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections

''' <summary>
''' Every routine here reuses these module-level controls and clears or reloads them, so calls must
''' run one at a time on the thread that created the controls.
''' </summary>
Module RichTextUtilities

    Private WithEvents m_myRichTextBox As New RichTextBox
    Private WithEvents m_rtbLineHeight As New RichTextBox
    Private m_myTextBox As New TextBox
    Private m_myRichTextBoxHeight As Integer
    ''' <summary>
    ''' The Graphics comes from a TextBox that is never shown, and all character widths are measured
    ''' against it.
    ''' </summary>
    Private m_myGraphics As Graphics = m_myTextBox.CreateGraphics
    Private m_myStringFormat As New StringFormat
    Private m_lineHeight As Integer

    ''' <summary>
    ''' Class to store a text line's start and end
    ''' </summary>
    Public Class TextLineStartAndLength

        ''' <summary>
        ''' Gets and sets the text line's selection start point
        ''' </summary>
        Public Property SelectionStart As Integer

        ''' <summary>
        ''' Gets and sets the text line's selection length
        ''' </summary>
        Public Property SelectionLength As Integer

    End Class

    ''' <summary>
    ''' Converts selected text to *.rtf
    ''' </summary>
    ''' <param name="myText">Selected text</param>
    ''' <param name="myFont">Font to use</param>
    ''' <param name="myColor">Font color to use</param>
    ''' <returns>A string containing the *.rtf</returns>
    Public Function TextToRtf(
        myText As String,
        myFont As Font,
        myColor As System.Drawing.Color
    ) As String

        'Return the text as *.rtf
        m_myRichTextBox.Font = myFont
        ' Font and colour are set before the text, so the plain text takes them and the returned
        ' RTF carries them. The shared box keeps this font afterwards.
        m_myRichTextBox.ForeColor = myColor
        m_myRichTextBox.Text = myText
        Return m_myRichTextBox.Rtf

    End Function

    ''' <summary>
    ''' Sets up the RichTextBox(es) used to calculate things
    ''' </summary>
    Public Sub RichTextBoxSetup()

        ' Without this call the line-height box wraps at its default width, so a long line would
        ' report the height of several lines. The boxes are never shown, so their handles are made
        ' here: a box without one lays out no text and reports no size on its first loads.
        m_rtbLineHeight.CreateControl()
        m_myRichTextBox.CreateControl()
        m_rtbLineHeight.WordWrap = False
        m_rtbLineHeight.ScrollBars = RichTextBoxScrollBars.None
        m_myRichTextBox.ShowSelectionMargin = False
        m_myRichTextBox.WordWrap = True
        m_myRichTextBox.ScrollBars = RichTextBoxScrollBars.None
        m_myRichTextBox.ShowSelectionMargin = False
        m_myGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        m_myStringFormat = StringFormat.GenericTypographic
        ' Assigning FormatFlags replaces the flags the generic typographic format carried, leaving
        ' only NoClip.
        m_myStringFormat.FormatFlags = StringFormatFlags.NoClip
        m_myStringFormat.Alignment = StringAlignment.Near
        m_myStringFormat.LineAlignment = StringAlignment.Near

    End Sub

    ''' <summary>
    ''' Creates a RichTextLineCollection based on the specified parameters
    ''' </summary>
    ''' <param name="rtf">The text as *.rtf</param>
    ''' <param name="text">The text as text</param>
    ''' <param name="width">The maximum width of the paragraph</param>
    ''' <param name="isAnswerKey">Value indicating if the RTLC is for an answer key or now</param>
    ''' <param name="lineSpacing">The line spacing between lines</param>
    ''' <param name="textColor">The color of the text</param>
    ''' <param name="underlineColor">The color to use for the underline, if enabled</param>
    Public Function CreateRichTextLines(
        rtf As String,
        text As String,
        width As Integer,
        isAnswerKey As Boolean,
        lineSpacing As Integer,
        textColor As Color,
        hasUnderline As Boolean,
        underlineColor As Color,
        extraLines As Integer
    ) As RichTextLineCollection

        'Const
        '--------------------------
        Dim rtlc As New RichTextLineCollection
        Dim myHeight As Integer
        Dim myRtli As RichTextLineItem = Nothing
        Dim myCrLF As Boolean = True
        Dim myRtl As New TCollection(Of TextLineStartAndLength)

        'Prepare for the value
        '----------------------------------
        m_myRichTextBox.Clear()
        m_myRichTextBox.Height = 0
        ' Text wraps at 96% of the requested width, so a width of 500 wraps at 480.
        m_myRichTextBox.Width = width * 0.96

        'Attempt to set the value
        '-------------------------------------------
        Try
            ' An invalid RTF string makes the setter throw ArgumentException, and the plain text
            ' is loaded instead.
            m_myRichTextBox.Rtf = rtf
        Catch ex As ArgumentException
            m_myRichTextBox.Text = text
        End Try
        ' Height 0 followed by the load stores the content height through ContentsResized.
        ' Doubling it keeps every wrapped line inside the client area, which the line scan needs.
        m_myRichTextBox.Height = (m_myRichTextBoxHeight * 2)
        Dim currentLineWidth = GetCalculatedLineWidth(m_myRichTextBox)

        'Is current line width > allowed width
        '-------------------------------------------------
        If currentLineWidth > width Then

            'Get adjusted ratio
            '----------------------------------------------
            Dim adjustedRatio As Decimal = width / currentLineWidth
            ' With width 500, box width 480 and a measured 600, the ratio is 0.8333 less 0.025, or
            ' 0.8083. The box is then reflowed at 480 × 0.8083 = 388.
            adjustedRatio -= 0.025

            'Get adjusted width
            '----------------------------------------
            Dim adjustedWidth As Integer =
                m_myRichTextBox.Width * adjustedRatio

            'Prepare for the value
            '-------------------------------------------
            m_myRichTextBox.Clear()
            m_myRichTextBox.Height = 0
            m_myRichTextBox.Width = adjustedWidth

            'Try to set the value
            '----------------------------------------
            Try
                m_myRichTextBox.Rtf = rtf
            Catch ex As ArgumentException
                m_myRichTextBox.Text = text
            End Try
            m_myRichTextBox.Height = (m_myRichTextBoxHeight * 2)
        End If

        'Get text lines start and end
        '-----------------------------------------------
        myRtl =
            GetTextLinesStartAndEnd(
                m_myRichTextBox)

        'Make sure {{abc}} are still protected
        '-----------------------------------------------------
        If Regex.IsMatch(m_myRichTextBox.Text, "\{{.*?\}}") Then

            ' Only the first "{{" and the first "}}" after it are used, so only one marked range gets
            ' protected. This runs after the line list has been built.
            Dim mStartLocation As Integer = m_myRichTextBox.Text.IndexOf("{{", System.StringComparison.Ordinal)
            Dim mEndLocation As Integer = (m_myRichTextBox.Text.IndexOf("}}", mStartLocation, System.StringComparison.Ordinal) + 2)
            Dim mLen = (mEndLocation - mStartLocation)

            m_myRichTextBox.SelectionStart = mStartLocation
            m_myRichTextBox.SelectionLength = mLen
            m_myRichTextBox.SelectionProtected = True

        End If

        'Proceed for each line
        '-------------------------------------------
        For Each item In myRtl

            'Get the line
            '------------------------------------------------
            myRtli = New RichTextLineItem
            myRtli.HasUnderline = hasUnderline
            myRtli.UnderlineColor = underlineColor
            myRtli.LineSpacing = lineSpacing
            myRtli.IsAnswerKey = isAnswerKey
            myRtli.MyColor = textColor
            ' Each line is selected so its alignment, RTF, text and font can be read from the
            ' selection.
            m_myRichTextBox.SelectionStart = item.SelectionStart
            m_myRichTextBox.SelectionLength = item.SelectionLength
            myRtli.Alignment = m_myRichTextBox.SelectionAlignment
            myRtli.Rtf = m_myRichTextBox.SelectedRtf
            myRtli.Text = m_myRichTextBox.SelectedText
            myRtli.TextHeight = GetLineHeight(myRtli.Rtf)
            myRtli.Height = myRtli.TextHeight + lineSpacing
            myHeight += myRtli.Height
            ' An empty selection leaves MyDefaultFont unset.
            If m_myRichTextBox.SelectedText.Length > 0 Then
                myRtli.MyDefaultFont = m_myRichTextBox.SelectionFont
            End If
            ' The first line always counts as a CR line. After that, a line counts only if the
            ' previous non-empty line ended in a line feed. Empty lines keep the earlier state.
            myRtli.IsCRLine = myCrLF

            If myRtli.Text <> String.Empty Then
                If myRtli.Text.Substring(myRtli.Text.Length - 1, 1) = Convert.ToChar(10) Then
                    myCrLF = True
                Else
                    myCrLF = False
                End If
            End If

            myRtli.Width = width
            rtlc.Add(myRtli)

        Next

        'Restore the font
        '-------------------------------------
        If m_myRichTextBox.Text.Length > 0 Then
            ' The font of the last selected line becomes the box font, so the extra lines below
            ' hold empty RTF in that font.
            m_myRichTextBox.Font = m_myRichTextBox.SelectionFont
        End If
        m_myRichTextBox.Text = String.Empty

        'Add the extra lines
        '------------------------------------------
        For N As Integer = 0 To extraLines - 1

            'Create and add the line
            '----------------------------------------------------------
            myRtli = New RichTextLineItem
            myRtli.HasUnderline = hasUnderline
            myRtli.UnderlineColor = underlineColor
            myRtli.LineSpacing = lineSpacing
            myRtli.IsAnswerKey = isAnswerKey
            myRtli.MyColor = textColor
            ' Extra lines are empty, so their height is that of a blank line in the restored font.
            myRtli.Rtf = m_myRichTextBox.Rtf
            myRtli.Text = m_myRichTextBox.Text
            myRtli.Width = width
            myRtli.TextHeight = GetLineHeight(myRtli.Rtf)
            myRtli.Height = myRtli.TextHeight + lineSpacing
            myRtli.Alignment = m_myRichTextBox.SelectionAlignment
            myHeight += myRtli.Height
            rtlc.Add(myRtli)

        Next

        'Adjust for the last line's spacing
        '----------------------------------------------------
        If myRtli IsNot Nothing Then
            ' Only the final line drops its spacing. Three lines of height 20 with spacing 5 give
            ' 25 + 25 + 20 = 70.
            myRtli.Height -= lineSpacing
            myRtli.NoLineSpacing = True
            myHeight -= lineSpacing
        End If

        'Set height and return value
        '-----------------------------------------
        rtlc.Height = myHeight
        Return rtlc

    End Function

    ''' <summary>
    ''' Gets the true height of the rtf line
    ''' </summary>
    ''' <param name="rtf">The *.rtf to use</param>
    ''' <returns>A value indicating the height of the rtf line</returns>
    Private Function GetLineHeight(
        rtf As String
    ) As Integer

        m_rtbLineHeight.Clear()
        m_rtbLineHeight.Height = 0
        m_rtbLineHeight.Rtf = rtf
        ' The height comes from the ContentsResized handler during the load above, minus one, so
        ' 20 gives 19. If no event fires, an earlier call's value is returned.
        Return m_lineHeight - 1

    End Function

    ''' <summary>
    ''' Finds the line with the most characters (the first one on a tie) and measures its drawn
    ''' width. It returns 0 when every line is empty.
    ''' </summary>
    Private Function GetCalculatedLineWidth(
        myRichTextBox As RichTextBox
    ) As Single

        Dim retVal As Single
        Dim selectionStart As Integer
        Dim selectionLength As Integer
        Dim myList = New TCollection(Of TextLineStartAndLength)
        myList = GetTextLinesStartAndEnd(myRichTextBox)

        For Each item In myList
            If item.SelectionLength > selectionLength Then
                selectionStart = item.SelectionStart
                selectionLength = item.SelectionLength
            End If
        Next

        If selectionLength > 0 Then
            retVal = GetCumulativeCharacterWidth(myRichTextBox, selectionStart, selectionLength)
        End If

        Return retVal

    End Function

    Private Function GetCumulativeCharacterWidth(
        myRichTextBox As RichTextBox,
        selectionStart As Integer,
        selectionLength As Integer
    ) As Single

        Dim retVal As Single
        Dim c As String = String.Empty
        Dim w As Single
        myRichTextBox.Select(selectionStart, selectionLength)

        'Check for alignment
        '------------------------------------
        If myRichTextBox.SelectionAlignment = HorizontalAlignment.Center _
        OrElse myRichTextBox.SelectionAlignment = HorizontalAlignment.Right Then
            ' This is the X offset of the selection's first character, so centring or right
            ' alignment adds the leading gap.
            retVal += myRichTextBox.GetPositionFromCharIndex(selectionStart).X
        End If

        'Check for indent
        '------------------------------
        If myRichTextBox.SelectionIndent > 0 Then
            retVal += myRichTextBox.SelectionIndent
        End If

        'Loop to check each char
        '--------------------------------------
        For N As Integer = selectionStart To (selectionStart + selectionLength) - 1

            'Select the char and get the character
            '------------------------------------------------------------
            myRichTextBox.Select(N, 1)
            c = myRichTextBox.SelectedText

            If c.Length > 0 Then

                ' A lone space measures near zero under the typographic format, so the width of
                ' "f" is counted for it.
                If c.Trim = String.Empty Then

                    'Check for a single space
                    '--------------------------------------------
                    If Asc(c) = 32 Then
                        w = m_myGraphics.MeasureString("f", myRichTextBox.SelectionFont, 0, m_myStringFormat).Width
                        retVal += w
                    Else
                        ' Other whitespace, such as tabs, adds nothing to the total.
                        w = myRichTextBox.GetPositionFromCharIndex(N).X
                    End If

                Else
                    w = m_myGraphics.MeasureString(c, myRichTextBox.SelectionFont, 0, m_myStringFormat).Width
                    retVal += w
                End If

            End If

        Next

        Return retVal

    End Function

    ''' <summary>
    ''' Splits the wrapped text into lines by probing the left edge every 5 pixels down the client
    ''' area. The box must be tall enough to show every line.
    ''' </summary>
    Private Function GetTextLinesStartAndEnd(
        myRichTextBox As RichTextBox
    ) As TCollection(Of TextLineStartAndLength)

        'Const
        '------------------------
        Dim pos As Integer
        Dim currentLine As Integer
        Dim point As Point
        Dim selStart As Integer
        Dim newStart As Integer
        Dim selLine As Integer
        Dim tll As TextLineStartAndLength

        Dim retVal = New TCollection(Of TextLineStartAndLength)

        ' A line shorter than 5 pixels may fall between probes and merge into its neighbour.
        For pos = 0 To (myRichTextBox.ClientRectangle.Height - 1) Step 5

            point = New Point(0, pos)
            selStart = myRichTextBox.GetCharIndexFromPosition(point)
            selLine = myRichTextBox.GetLineFromCharIndex(selStart)

            If selLine <> currentLine Then

                'Update the current line
                '------------------------------------
                currentLine = selLine

                'Add the previous line
                '---------------------------------
                tll = New TextLineStartAndLength
                tll.SelectionStart = newStart
                ' Each length runs up to the first character of the next line, so trailing spaces
                ' and the line feed stay with the earlier line.
                tll.SelectionLength = selStart - newStart
                newStart = selStart
                retVal.Add(tll)

            End If

        Next

        'Add the last line
        '--------------------------------------------
        tll = New TextLineStartAndLength
        tll.SelectionStart = newStart
        ' One item is always added, so empty text yields a single line of length 0.
        tll.SelectionLength = myRichTextBox.TextLength - newStart
        retVal.Add(tll)

        Return retVal

    End Function

    ''' <summary>
    ''' Updates the font for the rtf
    ''' </summary>
    ''' <param name="rtf">The *.rtf to use</param>
    ''' <param name="text">The string to use in case of error</param>
    ''' <param name="newFont">The font to use</param>
    ''' <returns>A string of the *.rtf</returns>
    Public Function UpdateFont(
        rtf As String,
        text As String,
        newFont As Font
    ) As String

        Using myRichTextBox As New RichTextBox

            'Prepare to process
            '--------------------------------
            myRichTextBox.Width = 600
            myRichTextBox.ScrollBars = RichTextBoxScrollBars.None
            myRichTextBox.ShowSelectionMargin = False

            'Create the richtextbox
            '------------------------------------
            Try
                myRichTextBox.Rtf = rtf
            Catch ex As ArgumentException
                myRichTextBox.Text = text
            Catch ex As System.ComponentModel.Win32Exception
                myRichTextBox.Text = text
            End Try

            'Update the font
            '---------------------------------------
            myRichTextBox.Font = New Font(newFont.Name, newFont.Size, newFont.Style)
            ' Every character gets the new name, size and style, so mixed bold or italic runs in
            ' the input are lost.
            For N As Integer = 0 To myRichTextBox.TextLength - 1
                myRichTextBox.Select(N, 1)
                myRichTextBox.SelectionFont = myRichTextBox.Font
            Next

            'Return the result
            '-----------------------------
            Return myRichTextBox.Rtf

        End Using

    End Function

    ''' <summary>
    ''' Updates the color for the rtf
    ''' </summary>
    ''' <param name="rtf">The *.rtf to use</param>
    ''' <param name="text">The string to use in case of error</param>
    ''' <param name="newColor">The color to use</param>
    ''' <returns>A string of the *.rtf</returns>
    Public Function UpdateColor(
        rtf As String,
        text As String,
        newColor As Color
    ) As String

        Using myRichTextBox As New RichTextBox

            'Prepare to process
            '--------------------------------
            myRichTextBox.Width = 600
            myRichTextBox.ScrollBars = RichTextBoxScrollBars.None
            myRichTextBox.ShowSelectionMargin = False
            ' ForeColor is set before loading, so the plain-text fallback is coloured too.
            myRichTextBox.ForeColor = newColor

            'Create the richtextbox
            '------------------------------------
            Try
                myRichTextBox.Rtf = rtf
            Catch ex As ArgumentException
                myRichTextBox.Text = text
            Catch ex As System.ComponentModel.Win32Exception
                myRichTextBox.Text = text
            End Try

            'Update the color
            '---------------------------------------
            For N As Integer = 0 To myRichTextBox.TextLength - 1
                ' Recolouring each character replaces any colours held in the RTF.
                myRichTextBox.Select(N, 1)
                myRichTextBox.SelectionColor = newColor
            Next

            'Return the result
            '-----------------------------
            Return myRichTextBox.Rtf

        End Using

    End Function

    ''' <summary>
    ''' Handles the event when the contents are resized
    ''' </summary>
    Private Sub m_rtbLineHeight_ContentsResized(
        sender As Object,
        e As System.Windows.Forms.ContentsResizedEventArgs
    ) Handles m_rtbLineHeight.ContentsResized

        ' GetLineHeight reads this value right after it loads the box.
        m_lineHeight = e.NewRectangle.Height

    End Sub

    ''' <summary>
    ''' Handles the event when the contents are resized
    ''' </summary>
    Private Sub m_myRichTextBox_ContentsResized(
        sender As Object,
        e As System.Windows.Forms.ContentsResizedEventArgs
    ) Handles m_myRichTextBox.ContentsResized

        ' CreateRichTextLines uses this value to size the box before scanning lines.
        m_myRichTextBoxHeight = e.NewRectangle.Height

    End Sub

End Module
