Namespace Numeration
''' <summary>
''' Edits the two values of one lowest common multiple exercise.
''' </summary>
Public Class LowestCommonMultipleEditor

    Public Sub New()
        InitializeComponent()
        TwoNumberEditor.Attach(Me, TextBox1, TextBox2, False)
    End Sub

End Class
End Namespace
