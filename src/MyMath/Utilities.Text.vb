' Breaks text into lines that fit within width in the given font, returned as strings in an
' ArrayList. GetTextLines builds the current line in a StringBuilder, measuring it through
' StringUtilities.GetBufferedStringWidth after each character. A carriage return ends a line, and
' a line that reaches the width is cut at its last space before scanning resumes.
Namespace MyMath
''' <summary>
''' The line breaking of Utilities, apart because it measures through StringUtilities.
''' </summary>
Partial Module Utilities

    Public Function GetTextLines(ByVal text As String, ByVal width As Decimal, ByVal myFont As Font) As ArrayList
        If text Is Nothing Then Throw New ArgumentNullException("text")
        ' Kept one ahead of the builder's length at the top of each pass. At a carriage return it
        ' equals the characters collected, and after an append it is the index of the last one.
        Dim currentCharacterWidth As Integer = 1
        Dim currentCharacter As String = String.Empty
        Dim sbCurrentLine As New System.Text.StringBuilder
        Dim lineCount As Integer
        Dim currentLineWidth As Decimal
        Dim i As Integer
        Dim j As Integer
        Dim lineLength As Integer
        Dim lineStart As Integer = 0
        Dim lineEnd As Integer
        Dim lineText As ArrayList = New ArrayList
        Dim line As String = String.Empty

        For x As Integer = 0 To text.Length - 1
            currentCharacter = text.Substring(x, 1)
            If currentCharacter = ControlChars.Cr Then
                lineLength = currentCharacterWidth - 1
                Try
                    If lineLength - lineStart > 1 Then
                        line = sbCurrentLine.ToString.Substring(lineStart, lineLength)
                    Else
                        line = String.Empty
                    End If
                    lineCount += 1
                    lineText.Add(line)
                Catch ex As ArgumentOutOfRangeException
                    'text line is empty - do nothing
                Catch ex As ArgumentNullException
                    'happens with empty text - do nothing
                Catch ex As ArgumentException
                    'happens with empty text - do nothing
                End Try
                sbCurrentLine.Length = 0
                currentLineWidth = 0
                currentCharacterWidth = 0
            ElseIf currentCharacter = ControlChars.Lf Then
                sbCurrentLine.Length = 0
                currentLineWidth = 0
                currentCharacterWidth = 0
            ElseIf currentCharacter = ControlChars.Tab Then
                ' A tab becomes ten spaces; the 9 here plus the 1 at the loop's end keep the
                ' counter in step with the builder.
                sbCurrentLine.Append("          ")
                currentCharacterWidth += 9
            Else
                sbCurrentLine.Append(text.Substring(x, 1))
                Try
                    currentLineWidth = StringUtilities.GetBufferedStringWidth(sbCurrentLine.ToString, myFont)
                Catch ex As ArgumentNullException
                    currentLineWidth = 0
                Catch ex As ArgumentException
                    currentLineWidth = 0
                End Try
                If currentLineWidth >= width Then
                    j = 0
                    For i = currentCharacterWidth - 1 To 0 Step -1
                        j += 1 'this count is important to the original code and must be preserved *****
                        If sbCurrentLine.ToString.Substring(i, 1) = " " Then Exit For
                    Next
                    lineEnd = i
                    ' Without a space the loop leaves i at -1, so only the first character is
                    ' taken as the line.
                    If lineEnd < 0 Then lineEnd = lineStart + 1
                    lineCount += 1
                    If lineStart = lineEnd Then
                        lineText.Add(String.Empty)
                    Else
                        lineText.Add(sbCurrentLine.ToString.Substring(lineStart, lineEnd))
                    End If
                    ' Steps x back by the characters after the space, so the next pass starts
                    ' right after it. With "ab cd" overflowing at d, j is 3, "ab" is added and x
                    ' moves back 2, to the space.
                    x -= j - 1
                    sbCurrentLine.Length = 0
                    currentLineWidth = 0
                    currentCharacterWidth = 0
                End If
            End If
            ' Reaching the last character adds whatever the builder holds, which is an empty line
            ' after a final carriage return.
            If x = text.Length - 1 Then
                lineCount += 1
                lineText.Add(sbCurrentLine.ToString.Substring(lineStart))
            End If
            currentCharacterWidth += 1
        Next
        Return lineText
    End Function

End Module
End Namespace
