Namespace Fractions
''' <summary>
''' Edit dialog for one exercise of two fractions or mixed numbers: for each a whole number box
''' (left, empty stands for 0), a numerator box and a denominator box.
''' </summary>
Public Class ComparingFractionsEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The group box is created by this field initializer, before the constructor runs, so NewBox
    ''' can add the six text boxes to it.
    ''' </summary>
    Friend WithEvents GroupBox1 As New GroupBox
    ''' <summary>
    ''' Index 0 holds the first fraction's boxes and index 1 the second's, in the order Setup and
    ''' AcquireEditedValues use.
    ''' </summary>
    Private ReadOnly _whole(1) As TextBox
    Private ReadOnly _numerator(1) As TextBox
    Private ReadOnly _denominator(1) As TextBox

#Region "Constructors"
    Public Sub New()
        Dim myFont As Font = SystemFonts.MessageBoxFont
        Font = New Font(myFont.Name, 9, myFont.Style)
        Text = "Edit Exercise"
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(270, 151)
        GroupBox1.SetBounds(14, 14, 242, 87)
        ' The second fraction sits 120 pixels to the right of the first. For i = 1 the whole box
        ' is at left 134 and the numerator and denominator at left 188. The numerator is at top
        ' 18, the denominator at top 52, and the whole box at 38 between them.
        For i As Integer = 0 To 1
            _whole(i) = NewBox(14 + i * 120, 38)
            _numerator(i) = NewBox(68 + i * 120, 18)
            _denominator(i) = NewBox(68 + i * 120, 52)
        Next
        ' These DialogResult values close the form with that result, and the FormClosing handler
        ' checks it.
        Dim buttonOk As New Button With {.Text = "&OK", .DialogResult = Windows.Forms.DialogResult.OK}
        Dim buttonCancel As New Button With {.Text = "&Cancel", .DialogResult = Windows.Forms.DialogResult.Cancel}
        buttonOk.SetBounds(74, 112, 87, 27)
        buttonCancel.SetBounds(169, 112, 87, 27)
        Controls.AddRange(New Control() {GroupBox1, buttonOk, buttonCancel})
        AcceptButton = buttonOk
        CancelButton = buttonCancel
    End Sub

    Private Function NewBox(left As Integer, top As Integer) As TextBox
        ' With MaxLength 2 and the digits-only key filter, typed input stays in 0 to 99.
        Dim box As New TextBox With {.MaxLength = 2}
        box.SetBounds(left, top, 40, 23)
        AddHandler box.KeyPress, AddressOf TextBox_KeyPress
        GroupBox1.Controls.Add(box)
        Return box
    End Function
#End Region

#Region "Implementation"
    ''' <summary>
    ''' The group needs at least two fractions; only the first two are shown.
    ''' </summary>
    Public Sub Setup(ByVal group As FractionGroup)
        If group Is Nothing Then Throw New ArgumentNullException(NameOf(group))
        SetupFractions(group.Fractions(0), group.Fractions(1))
    End Sub

    Protected Sub SetupFractions(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction)
        Dim fractions() As Fraction = {fraction1, fraction2}
        For i As Integer = 0 To 1
            ' A whole part of 0 is shown as an empty box, which AcquireFraction reads back as 0.
            _whole(i).Text = If(fractions(i).CardinalNumber = 0, String.Empty, CStr(fractions(i).CardinalNumber))
            _numerator(i).Text = CStr(fractions(i).Numerator)
            _denominator(i).Text = CStr(fractions(i).Denominator)
        Next
    End Sub

    ''' <summary>
    ''' Each call builds a new group from the current box texts. The boxes are checked only when the
    ''' dialog closes with OK.
    ''' </summary>
    Public Function AcquireEditedValues() As FractionGroup
        Dim group As New FractionGroup
        group.Fractions.Add(AcquireFraction(0))
        group.Fractions.Add(AcquireFraction(1))
        Return group
    End Function

    Protected Function AcquireFraction(ByVal index As Integer) As Fraction
        ' An empty whole box is written back as "0" so that CInt succeeds, which also changes the
        ' text the user sees.
        If _whole(index).Text = String.Empty Then _whole(index).Text = CStr(0)
        ' The arguments go in the order numerator, denominator, whole. For example, boxes "", "3",
        ' "4" give a whole part of 0 and the fraction 3/4.
        Return New Fraction(CInt(_numerator(index).Text), CInt(_denominator(index).Text), CInt(_whole(index).Text))
    End Function

    ''' <summary>
    ''' This runs on every activation, not only the first, and puts the caret on the first numerator
    ''' with its text selected.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        _numerator(0).Focus()
        _numerator(0).SelectAll()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Only digits and control keys such as Backspace.
        e.Handled = Not (Char.IsNumber(e.KeyChar) OrElse Char.IsControl(e.KeyChar))
    End Sub

    ''' <summary>
    ''' Numerators and denominators must be greater than zero; the whole numbers may stay empty.
    ''' </summary>
    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel or any other result closes the form without checking the boxes.
        If DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' The boxes are checked in screen order, so the first bad one gets the focus. Whole boxes
        ' are not checked because empty means 0.
        For Each box As TextBox In New TextBox() {_numerator(0), _denominator(0), _numerator(1), _denominator(1)}
            If box.Text = String.Empty OrElse CInt(box.Text) = 0 Then
                MsgBox("Not a valid number. Must be greater than zero.", MsgBoxStyle.Exclamation, Application.ProductName)
                box.SelectAll()
                box.Focus()
                ' Cancelling the close keeps the dialog open so the user can correct the value.
                e.Cancel = True
                Exit Sub
            End If
        Next
    End Sub
#End Region

End Class

''' <summary>
''' The same dialog for the two mixed numbers of a mixed-operations exercise.
''' </summary>
Public Class MixedOperationsEditor
    Inherits ComparingFractionsEditor

    ''' <summary>
    ''' Overloads keeps the base Setup(group) and adds a form that takes the two fractions directly.
    ''' </summary>
    Public Overloads Sub Setup(ByVal fraction1 As Fraction, ByVal fraction2 As Fraction)
        SetupFractions(fraction1, fraction2)
    End Sub

    Public Function AcquireFraction1() As Fraction
        Return AcquireFraction(0)
    End Function

    Public Function AcquireFraction2() As Fraction
        Return AcquireFraction(1)
    End Function
End Class
End Namespace
