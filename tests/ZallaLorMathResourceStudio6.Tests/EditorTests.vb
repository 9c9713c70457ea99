Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports ZallaLor.MathResourceStudio6
Imports ZallaLor.MathResourceStudio6.Properties.Editors

''' <summary>
''' Exercises the property editors the way the property grid does: each test calls EditValue with a
''' provider that supplies only the fake editor service below, so the editor's drop-down or dialog
''' runs on a real form.
''' </summary>
Public Class EditorTests

    ''' <summary>
    ''' Shows the drop-down on a form and lets the test use it as a person would.
    ''' </summary>
    Private Class DropDownService
        Implements IWindowsFormsEditorService
        ''' <summary>
        ''' Callback that stands in for the user. DropDownControl calls it once the editor's control
        ''' is on a shown form.
        ''' </summary>
        Private ReadOnly _use As Action(Of Control)
        ''' <summary>
        ''' Decides how a dialog ends. Only ShowDialog reads it, so tests that open a dialog must
        ''' set it first.
        ''' </summary>
        Public Dialog As Func(Of Form, DialogResult)
        Public Sub New(use As Action(Of Control))
            _use = use
        End Sub
        ''' <summary>
        ''' The call is synchronous. The editor gets its result only after the callback returns, so
        ''' anything the callback leaves unconfirmed never reaches the value.
        ''' </summary>
        Public Sub DropDownControl(control As Control) Implements IWindowsFormsEditorService.DropDownControl
            Using form As New Form
                form.Controls.Add(control)
                form.Show()
                _use(control)
                ' Detaching the control keeps it from being disposed along with the form when the
                ' Using block ends, because disposing a form disposes the controls it still holds.
                form.Controls.Remove(control)
            End Using
        End Sub
        ''' <summary>
        ''' Does nothing because DropDownControl already returns as soon as the callback finishes.
        ''' </summary>
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Function ShowDialog(dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return Me.Dialog(dialog)
        End Function
    End Class

    Private Class Provider
        Implements IServiceProvider
        Private ReadOnly _service As IWindowsFormsEditorService
        Public Sub New(service As IWindowsFormsEditorService)
            _service = service
        End Sub
        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            ' Any service type other than the editor service gets Nothing.
            Return If(serviceType Is GetType(IWindowsFormsEditorService), _service, Nothing)
        End Function
    End Class

    Private Shared Function Edit(editor As Drawing.Design.UITypeEditor, value As String, use As Action(Of Control)) As Object
        ' The type descriptor context is Nothing, so only editors that work without a context can
        ' be tested this way.
        Return editor.EditValue(Nothing, New Provider(New DropDownService(use)), value)
    End Function

    Private Shared Sub Check(control As Control, text As String, checked As Boolean)
        ' Searches nested controls too. Indexing with (0) throws if no control of that name
        ' exists.
        Dim list As CheckedListBox = DirectCast(control.Controls.Find("CheckList", True)(0), CheckedListBox)
        ' If the text is not an item, IndexOf returns -1 and SetItemChecked throws, which fails
        ' the test.
        list.SetItemChecked(list.Items.IndexOf(text), checked)
    End Sub

    Private Shared Sub PressOk(control As Control)
        DirectCast(control.Controls.Find("ButtonOk", True)(0), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub DenominatorsComeBackCheckedInListOrder()
        Dim result = Edit(New EditorDenominators(), "8|3", Sub(c)
                                                             Check(c, "5", True)
                                                             PressOk(c)
                                                         End Sub)
        ' Starting from 8 and 3 and adding 5, the result comes back in list order, "3|5|8", not in
        ' the order the values were chosen.
        Assert.Equal("3|5|8", result)
    End Sub

    <Fact>
    Public Sub QuickFactsFirstValueChosenInItsEditorIsTheOnlyFirstOperand()
        ' AppSettings is shared, so it is created only when missing and settings from other tests
        ' stay as they are.
        If FormWorkspace.AppSettings Is Nothing Then FormWorkspace.AppSettings = New MyApplicationSettings
        Dim facts As New QuickFacts
        ' The editor is taken from the property's own descriptor, so the test uses whatever editor
        ' QuickFacts actually declares for FirstValue.
        Dim editor = CType(System.ComponentModel.TypeDescriptor.GetProperties(facts)("FirstValue").GetEditor(GetType(Drawing.Design.UITypeEditor)), Drawing.Design.UITypeEditor)
        facts.FirstValue = CStr(Edit(editor, facts.FirstValue, Sub(c)
                                                                  Dim list As CheckedListBox = DirectCast(c.Controls.Find("CheckList", True)(0), CheckedListBox)
                                                                  ' The list must offer exactly 13 entries before
                                                                  ' anything is chosen.
                                                                  Assert.Equal(13, list.Items.Count)
                                                                  For i As Integer = 0 To list.Items.Count - 1
                                                                      ' Every entry except "7" is unchecked, so exactly
                                                                      ' one value is chosen.
                                                                      list.SetItemChecked(i, CStr(list.Items(i)) = "7")
                                                                  Next
                                                                  PressOk(c)
                                                              End Sub))
        Assert.Equal("7", facts.FirstValue)
        facts.GenerateNewData()
        Assert.NotEmpty(facts.ValueSets)
        ' Every value set generated afterwards must use 7 as its first operand.
        Assert.All(facts.ValueSets, Sub(v) Assert.Equal(7, v.FirstValue))
    End Sub

    <Fact>
    Public Sub ListKeepsItsValueWhenNothingIsCheckedOrOkIsNotPressed()
        Dim none = Edit(New EditorDecimals(), "2", Sub(c)
                                                       Check(c, "2", False)
                                                       PressOk(c)
                                                   End Sub)
        Assert.Equal("2", none)
        ' No OK press here, so the drop-down closes with "4" checked and the value must stay "2".
        Dim closed = Edit(New EditorDecimals(), "2", Sub(c) Check(c, "4", True))
        Assert.Equal("2", closed)
    End Sub

    <Fact>
    Public Sub MultiLineTextTakesTheEditOnlyOnOk()
        For Each answer As DialogResult In {DialogResult.OK, DialogResult.Cancel}
            ' The callback is Nothing. Any drop-down call would fail on it, so this editor is
            ' expected to edit through ShowDialog.
            Dim service As New DropDownService(Nothing)
            service.Dialog = Function(form)
                                 ' The replacement text goes into the dialog's first TextBox
                                 ' before the dialog ends with the chosen result.
                                 form.Controls.OfType(Of TextBox)().First().Text = "Line 1" & vbCrLf & "Line 2"
                                 Return answer
                             End Function
            Dim result = New EditorMultiLineText().EditValue(Nothing, New Provider(service), "Old")
            ' OK must return the new two-line text. Cancel must return "Old" unchanged.
            Assert.Equal(If(answer = DialogResult.OK, "Line 1" & vbCrLf & "Line 2", "Old"), result)
        Next
    End Sub

    <Fact>
    Public Sub ExponentsListPositivesThenNegatives()
        Dim result = Edit(New EditorExponents2(), "2", Sub(c)
                                                           DirectCast(c.Controls.Find("chk3N", True)(0), CheckBox).Checked = True
                                                           DirectCast(c.Controls.Find("chk0", True)(0), CheckBox).Checked = True
                                                           PressOk(c)
                                                       End Sub)
        ' Starting from "2" and adding 0 and -3, the result lists non-negative values in ascending
        ' order first and then negative ones: "0|2|-3".
        Assert.Equal("0|2|-3", result)
    End Sub

End Class

Public Class ConverterTests

    <Fact>
    Public Sub ExercisesPerRowLimitedToAutoOneOrTwo()
        Dim converter As New ZallaLor.MathResourceStudio6.Properties.TypeConverters.ConverterQuestionsPerRowLimited2()
        ' A leading space and lower case are accepted and normalised to "Auto".
        Assert.Equal("Auto", converter.ConvertFromString(" auto"))
        Assert.Equal("2", converter.ConvertFromString("2"))
        ' A count above two is rejected with an ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() converter.ConvertFromString("3"))
    End Sub

End Class
