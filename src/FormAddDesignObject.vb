' Dialog that asks for a design object name that becomes a .dsg file in the Design Objects folder
' under the documents folder FileUtilities returns. Key filtering and the text check keep OK
' enabled only for a usable name. OK looks for an existing file with that name. If one exists, a
' second dialog lets the user either delete it and accept, or go back to edit the name. The caller
' reads DialogResult OK as acceptance.
#Region "Option Statements"

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region "Imports Statements"

Imports System.IO

#End Region

Public Class FormAddDesignObject

#Region "Standard Form Code"

  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Dim loadFont As Font = SystemFonts.MessageBoxFont
    ' Uses the system message-box font face and style, fixed at 9 points.
    Font = New Font(loadFont.Name, 9, loadFont.Style)

  End Sub

  Private Sub FormAddDesignObject_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ForeColor = FontUtilities.GetTextStyleColor
  End Sub

#End Region

#Region "Control Event Handlers"

  Private Sub TextBoxName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxName.KeyPress

    Select Case e.KeyChar
      ' Drops typed characters that Windows file names forbid.
      Case "\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c
        e.Handled = True
    End Select

  End Sub

  Private Sub TextBoxName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxName.TextChanged
    ' A name of only spaces, or one holding characters forbidden in file names (such as pasted
    ' text), keeps OK disabled, because OK makes no other name check.
    If TextBoxName.Text.Trim <> String.Empty AndAlso TextBoxName.Text.IndexOfAny(Path.GetInvalidFileNameChars()) < 0 Then
      ButtonOk.Enabled = True
    Else
      ButtonOk.Enabled = False
    End If
  End Sub

  Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOk.Click

    Dim dirPath As String = FileUtilities.AcquireValriTecDocumentsFolder & "\Design Objects"
    Dim filePath As String = dirPath & "\" & TextBoxName.Text & ".dsg"
    If File.Exists(filePath) Then
      Dim formObjExists As New FormObjectExists
      Dim result As DialogResult = formObjExists.ShowDialog
      If result = DialogResult.OK Then
        If formObjExists.RadioButton1.Checked = True Then
          ' The existing file is deleted before the form returns OK.
          File.Delete(filePath)
          Me.DialogResult = DialogResult.OK
          Me.Close()
        Else
          ' The whole name is selected so the user can type a replacement.
          TextBoxName.SelectionStart = 0
          TextBoxName.SelectionLength = CInt(TextBoxName.Text.Length)
        End If
      Else
        TextBoxName.SelectionStart = 0
        TextBoxName.SelectionLength = CInt(TextBoxName.Text.Length)
      End If

    Else
      Me.DialogResult = DialogResult.OK
      Me.Close()
    End If

  End Sub

#End Region

End Class
