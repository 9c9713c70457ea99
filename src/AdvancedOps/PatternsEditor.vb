Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace AdvancedOps
''' <summary>
''' Edits the pattern list of the multiple-operations set: a checked pattern is active. Add takes
''' the pattern typed in the box, Remove drops the selected one, Preview shows the selected pattern
''' filled with numbers from the set's range. Patterns gives back a new collection; the one passed
''' in is left unchanged. EquationsDefinedVariablePatternsEditor takes its list and buttons, with
''' its own pattern characters and preview.
''' </summary>
Public Class PatternsEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>The characters a pattern may hold, those it needs one of, and the hint shown otherwise.</summary>
    Protected PatternCharacters As String = "nde^()[]*/+- ="
    ''' <summary>
    ''' A derived editor sets all three in its constructor, after these initializers run, and
    ''' IsValidPattern and ButtonAdd_Click read them on each call, so the derived characters and
    ''' hint are the ones applied.
    ''' </summary>
    Protected RequiredCharacters As String = "nd"
    Protected PatternHint As String = "A pattern holds n (number), d (decimal), e (exponent), + - * / and ( ) [ ]."

    ''' <summary>
    ''' CheckOnClick makes one click toggle a pattern's check, which the Patterns getter reads as
    ''' Active.
    ''' </summary>
    Friend WithEvents ListPatterns As New CheckedListBox With {.Location = New Point(12, 12), .Size = New Size(260, 184), .CheckOnClick = True}
    Friend WithEvents TextBoxPattern As New TextBox With {.Location = New Point(12, 204), .Size = New Size(170, 20)}
    Friend WithEvents ButtonAdd As New Button With {.Text = "&Add", .Location = New Point(190, 202), .Size = New Size(82, 24)}
    Friend WithEvents ButtonRemove As New Button With {.Text = "&Remove", .Location = New Point(280, 12), .Size = New Size(87, 27)}
    Friend WithEvents ButtonPreview As New Button With {.Text = "&Preview", .Location = New Point(280, 45), .Size = New Size(87, 27)}
    ''' <summary>
    ''' OK closes through its DialogResult with no further check: patterns are checked only as they
    ''' are added, and those loaded through Patterns are not checked at all.
    ''' </summary>
    Friend WithEvents ButtonOk As New Button With {.Text = "&OK", .DialogResult = DialogResult.OK, .Location = New Point(186, 236), .Size = New Size(87, 27)}
    Friend WithEvents ButtonCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(280, 236), .Size = New Size(87, 27)}

    ''' <summary>
    ''' The preview's number range; the two may be given in either order, as CreateSampleExpression
    ''' takes the smaller as low and the larger as high.
    ''' </summary>
    Public Property RangeHigh As Integer
    Public Property RangeLow As Integer
    ''' <summary>
    ''' These three are kept as text and passed on by CreateSampleExpression; of MaxDecimalPlaces
    ''' only the first character is read.
    ''' </summary>
    Public Property DecimalPlaces As String = String.Empty
    Public Property Exponents As String = String.Empty
    Public Property MaxDecimalPlaces As String = String.Empty

    Public Sub New()
        Text = "Edit Patterns"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(379, 275)
        ' A 9-point copy of the message-box font; CreateSampleExpression lays the preview out in
        ' this Font.
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        Font = New Font(messageBoxFont.Name, 9, messageBoxFont.Style)
        Controls.AddRange(New Control() {ListPatterns, TextBoxPattern, ButtonAdd, ButtonRemove, ButtonPreview, ButtonOk, ButtonCancel})
        AcceptButton = ButtonOk
        CancelButton = ButtonCancel
    End Sub

    Public Property Patterns As TCollection(Of PatternItem)
        Get
            ' Each read builds new PatternItems from the list's text and check states, so changes
            ' to the returned collection never reach the list.
            Dim items As New TCollection(Of PatternItem)
            For i As Integer = 0 To ListPatterns.Items.Count - 1
                items.Add(New PatternItem With {.Value = CStr(ListPatterns.Items(i)), .Active = ListPatterns.GetItemChecked(i)})
            Next
            Return items
        End Get
        Set(value As TCollection(Of PatternItem))
            ' Setting clears the list first, so Nothing leaves it empty rather than keeping the
            ' old patterns.
            ListPatterns.Items.Clear()
            If value Is Nothing Then Exit Property
            For Each pattern As PatternItem In value
                ListPatterns.Items.Add(pattern.Value, pattern.Active)
            Next
        End Set
    End Property

    ''' <summary>
    ''' A pattern needs at least one of the required characters and only the pattern characters.
    ''' </summary>
    Friend Function IsValidPattern(pattern As String) As Boolean
        If String.IsNullOrWhiteSpace(pattern) Then Return False
        ' With the base characters, 'n + n' passes, '+ -' fails for lack of n or d, and 'x + n'
        ' fails on the x in the loop below; spaces and '=' are among the allowed characters.
        If pattern.IndexOfAny(RequiredCharacters.ToCharArray()) < 0 Then Return False
        For Each character As Char In pattern
            If PatternCharacters.IndexOf(character) < 0 Then Return False
        Next
        Return True
    End Function

    Private Sub ButtonAdd_Click(sender As Object, e As System.EventArgs) Handles ButtonAdd.Click
        ' Trimmed before the check, so surrounding spaces are neither stored nor counted.
        Dim pattern As String = TextBoxPattern.Text.Trim()
        If Not IsValidPattern(pattern) Then
            MsgBox(PatternHint, MsgBoxStyle.Exclamation, Application.ProductName)
            TextBoxPattern.Focus()
            Exit Sub
        End If
        ' A new pattern is added checked, so it starts active; the list is not searched for an
        ' identical pattern, so one may appear twice.
        ListPatterns.Items.Add(pattern, True)
        TextBoxPattern.Clear()
    End Sub

    Private Sub ButtonRemove_Click(sender As Object, e As System.EventArgs) Handles ButtonRemove.Click
        ' With nothing selected the index is -1 and nothing is removed.
        If ListPatterns.SelectedIndex >= 0 Then ListPatterns.Items.RemoveAt(ListPatterns.SelectedIndex)
    End Sub

    Private Sub ButtonPreview_Click(sender As Object, e As System.EventArgs) Handles ButtonPreview.Click
        If ListPatterns.SelectedIndex >= 0 Then ShowPreview(CStr(ListPatterns.SelectedItem))
    End Sub

    ''' <summary>
    ''' Overridable so a derived editor can show its own preview form from the same button.
    ''' </summary>
    Protected Overridable Sub ShowPreview(pattern As String)
        Using preview As New FormMultipleOperationsExpressionPreview
            preview.MyExpression = CreateSampleExpression(pattern)
            preview.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' The pattern with random numbers from RangeLow to RangeHigh, solved and laid out in the
    ''' message-box font.
    ''' </summary>
    Friend Function CreateSampleExpression(pattern As String) As MultipleOperationsExpression
        Dim expression As New MultipleOperationsExpression With {.Pattern = pattern}
        Dim low As Integer = Math.Min(RangeLow, RangeHigh)
        Dim high As Integer = Math.Max(RangeLow, RangeHigh)
        ' '^' maps to ExpSymbol and each symbol's index picks its type from symbolTypes; braces,
        ' '=', spaces and any other characters are skipped without adding a piece.
        Dim symbols As String = "^()[]*/+-"
        Dim symbolTypes As AdvancedOpsComponentTypeEnumeration() = {AdvancedOpsComponentTypeEnumeration.ExpSymbol,
            AdvancedOpsComponentTypeEnumeration.LeftParenthesis, AdvancedOpsComponentTypeEnumeration.RightParenthesis,
            AdvancedOpsComponentTypeEnumeration.LeftBracket, AdvancedOpsComponentTypeEnumeration.RightBracket,
            AdvancedOpsComponentTypeEnumeration.SymbolMultiply, AdvancedOpsComponentTypeEnumeration.SymbolDivision,
            AdvancedOpsComponentTypeEnumeration.SymbolAddition, AdvancedOpsComponentTypeEnumeration.SymbolSubtraction}

        For Each character As Char In pattern
            Select Case character
                Case "n"c
                    ' Each n draws its own value, so the numbers of 'n + n' are drawn separately.
                    expression.ParseComponents.Add(New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, CStr(FormWorkspace.MyRandom.Next(low, high + 1))))
                Case "d"c
                    ' DecimalPlaces is asked for one count again for each d, and the first element
                    ' of the result is used.
                    Dim places As Integer = MyMath.Utilities.GetDecimalPlaces(DecimalPlaces, 1)(0)
                    expression.ParseComponents.Add(New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberDecimal, MyMath.Utilities.GetDecimalValue(FormWorkspace.MyRandom.Next(low, high + 1), places)))
                Case "e"c
                    ' The exponent is a piece of its own following the number before it, so 'ne'
                    ' yields a number and then an Exponent.
                    expression.ParseComponents.Add(New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, CStr(MyMath.Utilities.GetExponents(Exponents, 1)(0))))
                Case Else
                    If symbols.IndexOf(character) >= 0 Then
                        expression.ParseComponents.Add(New ParseComponent(symbolTypes(symbols.IndexOf(character)), character))
                    End If
            End Select
        Next

        ' Only the first character counts: '3' gives 3 and '12' gives 1; when the text is empty
        ' the expression keeps its own setting.
        If MaxDecimalPlaces.Length > 0 Then expression.MaxDecimalPlaces = CInt(MaxDecimalPlaces.Substring(0, 1))
        ' Calculated first, then the display built, then measured in this Font; the positions, 4
        ' pixels in from the left and top, come last.
        expression.Process()
        expression.SetDisplayValue()
        expression.Refresh(Font, Color.Black, Color.Red)
        expression.SetLocationLeft(4)
        expression.SetLocationTop(4)
        Return expression
    End Function

End Class
End Namespace
