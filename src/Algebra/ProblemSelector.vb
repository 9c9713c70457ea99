' Shows a list of number problems in a grid, with an editable Active tick and the read-only value
' on each row. The constructor fills the rows from the given collection. The select-all box sets
' every tick at once, and the OK handler writes the ticks back through the Problems property onto
' that same collection.
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Algebra
Public Class ProblemSelector

    Private _problems As TCollection(Of NumberProblem)
    Public ReadOnly Property Problems As TCollection(Of NumberProblem)
        Get
            Return _problems
        End Get
    End Property

    Public Sub New(problems As TCollection(Of NumberProblem))

        InitializeComponent()

        'Globalization stuff
        Dim msgbox_font As System.Drawing.Font = SystemFonts.MessageBoxFont
        ' The form uses the message-box font's family and style at 9 pt, and the grid uses them at
        ' 9.75 pt.
        Font = New Drawing.Font(msgbox_font.Name, 9, msgbox_font.Style)
        DataGridView.Font = New Drawing.Font(msgbox_font.Name, 9.75, msgbox_font.Style)
        BackColor = FormWorkspace.MetroColors.CanvasColorShadeLighter

        _problems = problems

        ' Row i is filled from problems(i) and keeps that index in its Tag, which the OK handler
        ' uses to write each tick back to the matching problem.
        For i = 0 To problems.Count - 1
            DataGridView.Rows.Add()
            DataGridView.Rows(i).Tag = i
            DataGridView.Rows(i).Cells(0).Value = problems(i).Active
            DataGridView.Rows(i).Cells(1).Value = problems(i).Value
        Next

        ' Only the tick column can be edited, so values can't be changed here.
        DataGridView.Columns(1).ReadOnly = True
        DataGridView.Columns(0).ReadOnly = False

    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click

        For Each r As DataGridViewRow In DataGridView.Rows

            Try
                ' The new-row placeholder matches no problem, so it is skipped.
                If r.IsNewRow Then Continue For
                ' A cell holding Nothing leaves that problem's Active flag as it was.
                If r.Cells(0).Value IsNot Nothing Then Problems(CInt(r.Tag)).Active = CType(r.Cells(0).Value, Boolean)
            Catch ex As NullReferenceException

            End Try
        Next

    End Sub

    Private Sub CheckBoxSelect_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxSelect.CheckedChanged

        Dim checked = CheckBoxSelect.Checked

        For Each r As DataGridViewRow In DataGridView.Rows
            ' This overwrites any ticks set one by one. Nothing reaches the problems until OK is
            ' clicked.
            r.Cells(0).Value = checked
        Next

    End Sub
End Class
End Namespace
