Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Algebra
''' <summary>
''' Edits the pattern list of the Equations - Defined Variable set, and of Equations I with
''' SolveForVariable: a checked pattern is active. Add takes the pattern typed in the box, Remove
''' drops the selected one, Preview shows the selected pattern filled with numbers and a variable
''' value from the set's range (for Equations I as the equation to solve). Patterns gives back a
''' new collection; the one passed in is left unchanged.
''' </summary>
Public Class EquationsDefinedVariablePatternsEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>The characters a pattern may hold.</summary>
    Private Const PatternCharacters As String = "vnde()[]{}*/+- ="

    Friend WithEvents ListPatterns As New CheckedListBox With {.Location = New Point(12, 12), .Size = New Size(260, 184), .CheckOnClick = True}
    Friend WithEvents TextBoxPattern As New TextBox With {.Location = New Point(12, 204), .Size = New Size(170, 20)}
    Friend WithEvents ButtonAdd As New Button With {.Text = "&Add", .Location = New Point(190, 202), .Size = New Size(82, 24)}
    Friend WithEvents ButtonRemove As New Button With {.Text = "&Remove", .Location = New Point(280, 12), .Size = New Size(87, 27)}
    Friend WithEvents ButtonPreview As New Button With {.Text = "&Preview", .Location = New Point(280, 45), .Size = New Size(87, 27)}
    Friend WithEvents ButtonOk As New Button With {.Text = "&OK", .DialogResult = DialogResult.OK, .Location = New Point(186, 236), .Size = New Size(87, 27)}
    Friend WithEvents ButtonCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(280, 236), .Size = New Size(87, 27)}

    Public Property RangeHigh As Integer
    Public Property RangeLow As Integer
    Public Property DecimalPlaces As String = String.Empty
    Public Property MaxDecimalPlaces As Integer
    Public Property Exponents As String = String.Empty
    Public Property LimitFractionalSolutions As Boolean
    Public Property LimitNegativeSolutions As Boolean
    Public Property VariableLetter As String = "n"
    Public Property PreventConsecutiveSymbols As Boolean
    Public Property DotForMultiplication As Boolean
    Public Property SolveForVariable As Boolean

    Public Sub New()
        Text = "Edit Patterns"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(379, 275)
        Dim messageBoxFont As Font = SystemFonts.MessageBoxFont
        Font = New Font(messageBoxFont.Name, 9, messageBoxFont.Style)
        Controls.AddRange(New Control() {ListPatterns, TextBoxPattern, ButtonAdd, ButtonRemove, ButtonPreview, ButtonOk, ButtonCancel})
        AcceptButton = ButtonOk
        CancelButton = ButtonCancel
    End Sub

    Public Property Patterns As TCollection(Of PatternItem)
        Get
            Dim items As New TCollection(Of PatternItem)
            For i As Integer = 0 To ListPatterns.Items.Count - 1
                items.Add(New PatternItem With {.Value = CStr(ListPatterns.Items(i)), .Active = ListPatterns.GetItemChecked(i)})
            Next
            Return items
        End Get
        Set(value As TCollection(Of PatternItem))
            ListPatterns.Items.Clear()
            If value Is Nothing Then Exit Property
            For Each pattern As PatternItem In value
                ListPatterns.Items.Add(pattern.Value, pattern.Active)
            Next
        End Set
    End Property

    ''' <summary>
    ''' A pattern needs the variable v and only the pattern characters.
    ''' </summary>
    Friend Shared Function IsValidPattern(pattern As String) As Boolean
        If String.IsNullOrWhiteSpace(pattern) OrElse pattern.IndexOf("v"c) < 0 Then Return False
        For Each character As Char In pattern
            If PatternCharacters.IndexOf(character) < 0 Then Return False
        Next
        Return True
    End Function

    Private Sub ButtonAdd_Click(sender As Object, e As System.EventArgs) Handles ButtonAdd.Click
        Dim pattern As String = TextBoxPattern.Text.Trim()
        If Not IsValidPattern(pattern) Then
            MsgBox("A pattern holds v (the variable), n (number), d (decimal), e (exponent), + - * / and ( ) [ ] { }.", MsgBoxStyle.Exclamation, Application.ProductName)
            TextBoxPattern.Focus()
            Exit Sub
        End If
        ListPatterns.Items.Add(pattern, True)
        TextBoxPattern.Clear()
    End Sub

    Private Sub ButtonRemove_Click(sender As Object, e As System.EventArgs) Handles ButtonRemove.Click
        If ListPatterns.SelectedIndex >= 0 Then ListPatterns.Items.RemoveAt(ListPatterns.SelectedIndex)
    End Sub

    Private Sub ButtonPreview_Click(sender As Object, e As System.EventArgs) Handles ButtonPreview.Click
        If ListPatterns.SelectedIndex < 0 Then Exit Sub
        Dim variableValue As Integer
        If SolveForVariable Then
            Using preview As New FormExpressionPreview With {.MyExpression = CreateSampleExpression(CStr(ListPatterns.SelectedItem), variableValue)}
                preview.ShowDialog(Me)
            End Using
            Exit Sub
        End If
        Using preview As New FormDefinedVariableExpressionPreview
            preview.MyExpression = CreateSampleExpression(CStr(ListPatterns.SelectedItem), variableValue)
            preview.DefinedVariableInstructions = "Evaluate the expression when " & VariableLetter & " = " & variableValue & "."
            preview.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' The pattern with random numbers from RangeLow to RangeHigh, solved and laid out in the
    ''' message-box font. variableValue gets the value given to the variable.
    ''' </summary>
    Friend Function CreateSampleExpression(pattern As String, ByRef variableValue As Integer) As EquationsDefinedVariableExpression
        Dim expression As New EquationsDefinedVariableExpression With {.Pattern = pattern, .MaxDecimalPlaces = MaxDecimalPlaces,
            .VariableLetter = VariableLetter, .DotForMultiplication = DotForMultiplication, .PreventConsecutiveSymbols = PreventConsecutiveSymbols, .SolveForVariable = SolveForVariable}
        Dim low As Integer = Math.Min(RangeLow, RangeHigh)
        Dim high As Integer = Math.Max(RangeLow, RangeHigh)
        variableValue = FormWorkspace.MyRandom.Next(low, high + 1)
        expression.ParsePattern(variableValue, low, high, MyMath.Utilities.GetDecimalPlaces(DecimalPlaces, 1), MyMath.Utilities.GetExponents(Exponents, 1))
        expression.SetParseValue()
        expression.CalculateSolution()
        expression.SetDisplayValue()
        expression.Refresh(Font, Color.Black, Color.Red)
        expression.SetLocationLeft(4, 0, 0, 0)
        expression.SetLocationTop(4)
        Return expression
    End Function

End Class
End Namespace
