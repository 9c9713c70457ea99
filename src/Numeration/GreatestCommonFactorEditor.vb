Namespace Numeration
''' <summary>
''' Edits the two values of one greatest common factor exercise.
''' </summary>
Public Class GreatestCommonFactorEditor

    Public Sub New()
        InitializeComponent()
        TwoNumberEditor.Attach(Me, TextBox1, TextBox2, False)
    End Sub

End Class
End Namespace
