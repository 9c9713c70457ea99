Namespace Measurement
''' <summary>
''' The temperature editor of Reading Thermometers: TemperatureConversionEditor's dialog, taking
''' whole degrees only.
''' </summary>
Public Class ReadingThermometersEditor
    Inherits TemperatureConversionEditor

    Protected Overrides Function IsValidEdit() As Boolean
        Dim val As Integer
        If Not Integer.TryParse(Me.TextBox1.Text.Trim, val) Then
            MsgBox("Not a valid whole number.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Application.ProductName)
            Me.TextBox1.SelectionStart = 0
            Me.TextBox1.SelectionLength = 0
            Me.TextBox1.Focus()
            Return False
        Else
            Return True
        End If

    End Function

End Class
End Namespace
