''' <summary>
''' Edits the base (TextBox1) and the exponent (TextBox2) of one Exponents exercise.
''' </summary>
Public Class ExponentsEditor

    Public Sub New()
        InitializeComponent()
        TwoNumberEditor.Attach(Me, TextBox1, TextBox2, True)
    End Sub

End Class
