' A drop-down property editor that lets the user tick exponents among nineteen check boxes and
' returns them as one pipe-separated string. The host sets EditorService and Exponents, then calls
' Setup, which builds the check box array and ticks each box whose caption matches a token. OK, by
' click or Enter, rebuilds the string from the ticked boxes and closes the drop-down through the
' editor service. Select All and Clear All set every box at once.
Namespace Properties.Editors
Public Class EditorExponentsControl2
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' True only while Setup sets the boxes from the string.
    ''' </summary>
    Private m_blnBlockEvents As Boolean
    Private arrChkBoxes() As CheckBox
    Public Sub New()
        Me.InitializeComponent()
        Dim f As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(f.Name, 9, f.Style)
    End Sub

    Private _editorService As System.Windows.Forms.Design.IWindowsFormsEditorService
    Friend Property EditorService() As System.Windows.Forms.Design.IWindowsFormsEditorService
        Get
            Return Me._editorService
        End Get
        Set(value As System.Windows.Forms.Design.IWindowsFormsEditorService)
            Me._editorService = value
        End Set
    End Property

    Private _exponents As String
    Public Property Exponents() As String
        Get
            Return Me._exponents
        End Get
        Set(value As String)
            Me._exponents = value
        End Set
    End Property

    Friend Sub Setup()
        ' This order, 0 to 9 and then 1N to 9N, is the order in which Close writes the tokens.
        arrChkBoxes = New CheckBox() {chk0, chk1, chk2, chk3, chk4, chk5, chk6, chk7, chk8, chk9, chk1N, chk2N, chk3N, chk4N, chk5N, chk6N, chk7N, chk8N, chk9N}
        Dim arrExps As String()
        ' Exponents must be set before Setup runs, since Split on Nothing fails. For example,
        ' "2|3" gives the tokens "2" and "3".
        arrExps = _exponents.Split("|"c)
        m_blnBlockEvents = True
        For i As Integer = 0 To 18
            arrChkBoxes(i).Checked = False
        Next
        Dim str As String = String.Empty
        For i As Integer = 0 To arrExps.Length - 1
            str = arrExps(i)
            For j As Integer = 0 To arrChkBoxes.Length - 1
                ' A token must equal a box caption exactly to be matched. Unknown tokens are
                ' skipped, and a repeated token just ticks the same box again.
                If arrChkBoxes(j).Text = str Then
                    arrChkBoxes(j).Checked = True
                    Exit For
                End If
            Next
        Next
        m_blnBlockEvents = False
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Close()
    End Sub
    Private Sub ButtonOk_KeyUp(sender As Object, e As KeyEventArgs) Handles ButtonOk.KeyUp
        If e.KeyCode = Keys.Enter Then Close()
    End Sub
    Private Sub Close()
        Dim i As Integer = 0
        _exponents = String.Empty
        For i = 0 To arrChkBoxes.Length - 1
            If arrChkBoxes(i).Checked Then
                ' If the boxes captioned "2" and "3" are ticked, this builds "2|3|", and the
                ' trailing bar is trimmed below.
                _exponents = _exponents & arrChkBoxes(i).Text & "|"
            End If
        Next
        If _exponents <> String.Empty Then
            _exponents = _exponents.Substring(0, _exponents.Length - 1)
        Else
            ' When no box is ticked, the result falls back to "2".
            _exponents = CStr(2)
        End If

        ' EditorService must have been set, or this call fails.
        EditorService.CloseDropDown()
    End Sub

    Private Sub ButtonClearAll_Click(sender As Object, e As EventArgs) Handles ButtonClearAll.Click
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next
    End Sub

    Private Sub ButtonSelectAll_Click(sender As Object, e As EventArgs) Handles ButtonSelectAll.Click
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = True
        Next
    End Sub
    Private Sub ButtonSelectAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonSelectAll.KeyUp
        ' The handler's parameter is typed as EventArgs, so it is cast to KeyEventArgs to read the
        ' key.
        If DirectCast(e, KeyEventArgs).KeyCode <> Keys.Enter Then Return

        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = True
        Next

    End Sub
    Private Sub ButtonClearAll_KeyUp(sender As Object, e As EventArgs) Handles ButtonClearAll.KeyUp
        If DirectCast(e, KeyEventArgs).KeyCode <> Keys.Enter Then Return
        For i As Integer = 0 To arrChkBoxes.Length - 1
            arrChkBoxes(i).Checked = False
        Next
    End Sub
End Class
End Namespace
