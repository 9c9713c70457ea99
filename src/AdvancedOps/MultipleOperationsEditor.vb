Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace AdvancedOps
''' <summary>
''' Edits one multiple-operations question as text, e.g. "2*(3+4)^2". On OK, ParseComponents holds
''' the text's pieces: numbers (a "-" before a number that follows no number or closer is its
''' sign), "^" with the digits after it as an exponent, brackets and + - * /.
''' </summary>
Public Class MultipleOperationsEditor
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As New GroupBox With {.Location = New Point(14, 6), .Size = New Size(300, 70)}
    Friend WithEvents TextBox1 As New TextBox With {.Location = New Point(10, 28), .Size = New Size(280, 20)}
    ''' <summary>
    ''' ButtonOk has no DialogResult of its own, unlike ButtonCancel, so the dialog stays open until
    ''' ButtonOk_Click sets OK after the text parses; AcceptButton puts Enter through the same
    ''' check.
    ''' </summary>
    Friend WithEvents ButtonOk As New Button With {.Text = "&OK", .Location = New Point(134, 84), .Size = New Size(87, 27)}
    Friend WithEvents ButtonCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(227, 84), .Size = New Size(87, 27)}

    ''' <summary>
    ''' Starts as an empty collection and is replaced only when OK succeeds, so after Cancel it
    ''' still holds what it held before; it is never Nothing.
    ''' </summary>
    Private _parseComponents As New TCollection(Of ParseComponent)

    Public Sub New()
        Text = "Edit Exercise"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(328, 122)
        GroupBox1.Controls.Add(TextBox1)
        Controls.AddRange(New Control() {GroupBox1, ButtonOk, ButtonCancel})
        AcceptButton = ButtonOk
        CancelButton = ButtonCancel
    End Sub

    Public ReadOnly Property ParseComponents As TCollection(Of ParseComponent)
        Get
            Return _parseComponents
        End Get
    End Property

    ''' <summary>
    ''' The pieces of the text, or Nothing when it holds a character that is none of them or no
    ''' number at all.
    ''' </summary>
    Friend Shared Function ParseText(text As String) As TCollection(Of ParseComponent)
        ' A character's position in this string picks its type from symbolTypes at the same index,
        ' so the two lists must stay in the same order.
        Const symbols As String = "()[]{}*/+-"
        Dim symbolTypes As AdvancedOpsComponentTypeEnumeration() = {
            AdvancedOpsComponentTypeEnumeration.LeftParenthesis, AdvancedOpsComponentTypeEnumeration.RightParenthesis,
            AdvancedOpsComponentTypeEnumeration.LeftBracket, AdvancedOpsComponentTypeEnumeration.RightBracket,
            AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace, AdvancedOpsComponentTypeEnumeration.RightCurlyBrace,
            AdvancedOpsComponentTypeEnumeration.SymbolMultiply, AdvancedOpsComponentTypeEnumeration.SymbolDivision,
            AdvancedOpsComponentTypeEnumeration.SymbolAddition, AdvancedOpsComponentTypeEnumeration.SymbolSubtraction}
        ' The decimal separator comes from the current culture: with ',' as the separator, '2.5'
        ' stops at the '.', which matches nothing and makes the whole text invalid.
        Dim separator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim components As New TCollection(Of ParseComponent)
        ' Only spaces are removed; a tab or any other whitespace reaches the final Else and
        ' rejects the text.
        Dim source As String = text.Replace(" ", String.Empty)
        Dim position As Integer
        Dim hasNumber As Boolean

        While position < source.Length
            Dim character As Char = source(position)
            Dim previous As ParseComponent = If(components.Count > 0, components(components.Count - 1), Nothing)
            ' A piece ends a value when it is a number, an exponent or a closer, and a '-' after
            ' one is subtraction: '3-4' gives 3, -, 4, while '(-4' and a leading '-4' give the
            ' number -4.
            Dim afterValue As Boolean = previous IsNot Nothing AndAlso
                (previous.ParseType = AdvancedOpsComponentTypeEnumeration.NumberInteger OrElse previous.ParseType = AdvancedOpsComponentTypeEnumeration.NumberDecimal OrElse
                 previous.ParseType = AdvancedOpsComponentTypeEnumeration.Exponent OrElse previous.ParseType = AdvancedOpsComponentTypeEnumeration.RightParenthesis OrElse
                 previous.ParseType = AdvancedOpsComponentTypeEnumeration.RightBracket OrElse previous.ParseType = AdvancedOpsComponentTypeEnumeration.RightCurlyBrace)
            Dim start As Integer = position
            ' Stepping past the sign leaves start on the '-', so the number's text keeps it; a '-'
            ' not followed by a digit stays put and is taken below as the subtraction symbol.
            If character = "-"c AndAlso Not afterValue AndAlso position + 1 < source.Length AndAlso Char.IsDigit(source(position + 1)) Then position += 1

            If Char.IsDigit(source(position)) Then
                ' Digits and the culture's separator, which may be longer than one character, are
                ' taken as one run, so '12.50' becomes a single piece.
                While position < source.Length AndAlso (Char.IsDigit(source(position)) OrElse source.Substring(position).StartsWith(separator))
                    position += If(Char.IsDigit(source(position)), 1, separator.Length)
                End While
                Dim number As String = source.Substring(start, position - start)
                ' Any separator in the text makes the piece NumberDecimal, otherwise
                ' NumberInteger, so '-7' is an integer.
                Dim type As AdvancedOpsComponentTypeEnumeration = If(number.Contains(separator), AdvancedOpsComponentTypeEnumeration.NumberDecimal, AdvancedOpsComponentTypeEnumeration.NumberInteger)
                components.Add(New ParseComponent(type, number))
                hasNumber = True
            ElseIf character = "^"c Then
                position += 1
                While position < source.Length AndAlso Char.IsDigit(source(position))
                    position += 1
                End While
                ' With no digits after the '^' (as in '2^(3)') only the '^' is kept, as ExpSymbol;
                ' otherwise the digits alone, without the '^', become the Exponent: '2^10' gives 2
                ' then Exponent 10.
                If position = start + 1 Then
                    components.Add(New ParseComponent(AdvancedOpsComponentTypeEnumeration.ExpSymbol, "^"))
                Else
                    components.Add(New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, source.Substring(start + 1, position - start - 1)))
                End If
            ElseIf symbols.IndexOf(character) >= 0 Then
                components.Add(New ParseComponent(symbolTypes(symbols.IndexOf(character)), character))
                position += 1
            Else
                ' Letters and any other unlisted character end parsing at once with Nothing.
                Return Nothing
            End If
        End While

        ' Text with no number, such as empty text or '()', is rejected even when every character
        ' was allowed.
        If Not hasNumber Then Return Nothing
        Return components
    End Function

    ''' <summary>
    ''' Closes with OK only when the text parses.
    ''' </summary>
    Private Sub ButtonOk_Click(sender As Object, e As System.EventArgs) Handles ButtonOk.Click
        Dim components As TCollection(Of ParseComponent) = ParseText(TextBox1.Text)
        If components Is Nothing Then
            MsgBox("Not a valid question: use numbers, ^ for exponents, + - * / and brackets.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBox1.Focus()
            Exit Sub
        End If
        ' Kept only after a successful parse, so ParseComponents reflects the text as it was when
        ' OK was pressed.
        _parseComponents = components
        DialogResult = DialogResult.OK
    End Sub

End Class
End Namespace
