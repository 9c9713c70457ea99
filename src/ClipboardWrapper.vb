''' <summary>
''' Reads text from the clipboard for the property grid's paste menu, whatever text format it was
''' put there in.
''' </summary>
Module ClipboardWrapper

    ''' <summary>True when the clipboard holds text as Unicode, plain text or RTF.</summary>
    Public Function ContainsAnyText() As Boolean
        Return Clipboard.ContainsText(TextDataFormat.UnicodeText) OrElse Clipboard.ContainsText(TextDataFormat.Text) OrElse ContainsRtf()
    End Function

    Public Function ContainsRtf() As Boolean
        Return Clipboard.ContainsText(TextDataFormat.Rtf)
    End Function

    Public Function GetRtf() As String
        Return Clipboard.GetText(TextDataFormat.Rtf)
    End Function

    ''' <summary>The clipboard's Unicode text, else its plain text.</summary>
    Public Function GetAnyText() As String
        If Clipboard.ContainsText(TextDataFormat.UnicodeText) Then Return Clipboard.GetText(TextDataFormat.UnicodeText)
        Return Clipboard.GetText(TextDataFormat.Text)
    End Function

End Module
