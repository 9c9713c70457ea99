Namespace Properties.Editors
''' <summary>
''' The drop-down of the list editors: one check box per choice, and OK. A value is a pipe list of
''' choices such as "3|4|5". OK writes the checked choices back in list order; with nothing
''' checked, or when the drop-down closes without OK, the value it was given stays.
''' </summary>
Public Class EditorListControl
    Inherits System.Windows.Forms.UserControl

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

    Private _values As String = String.Empty
    Public Property Values() As String
        Get
            Return Me._values
        End Get
        Set(value As String)
            Me._values = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the list with the choices and checks those that Values holds. Tokens are compared
    ''' after trimming, so " 4" checks "4".
    ''' </summary>
    Friend Sub Setup(ByVal choices As String())
        Dim tokens As New List(Of String)
        If _values IsNot Nothing Then
            For Each token As String In _values.Split("|"c)
                tokens.Add(token.Trim())
            Next
        End If
        CheckList.Items.Clear()
        For Each choice As String In choices
            CheckList.Items.Add(choice, tokens.Contains(choice))
        Next
        Me.Height = Math.Min(CheckList.ItemHeight * choices.Length + ButtonOk.Height + 12, 320)
        ' A drop-down host may size the control by its preferred size, which docked children
        ' leave near zero; the minimum keeps the whole list in view.
        Me.MinimumSize = Me.Size
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        If CheckList.CheckedItems.Count > 0 Then
            Dim checkedValues As New List(Of String)
            For Each item As Object In CheckList.CheckedItems
                checkedValues.Add(CStr(item))
            Next
            _values = String.Join("|", checkedValues.ToArray())
        End If
        EditorService.CloseDropDown()
    End Sub
End Class
End Namespace
