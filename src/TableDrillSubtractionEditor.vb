' Shows a values table as a grid of text boxes for a subtraction drill, in which the first row and
' first column hold operands and each inner cell holds the column operand minus the row operand.
' Setup builds one text box per table cell in row-major order, so a cell's position in
' tblLayout.Controls is row times ColumnCount plus column, and every other method finds cells by
' that index. Leaving any cell forces its text to an integer and recomputes all inner cells.
' UpdateValuesTable then copies the numeric cell texts back into ValuesTable in the same order.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Public Class TableDrillSubtractionEditor
    ''' <summary>
    ''' The table that UpdateValuesTable writes the edited values into.
    ''' </summary>
    Public Property ValuesTable() As MyMath.ValuesTable

    Public Sub New(sourceTable As MyMath.ValuesTable)

        ' This call is required by the designer.
        InitializeComponent()

        ' Uses the system message box font family and style, fixed at 9 points.
        Dim f As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(f.Name, 9, f.Style)

        Me.ValuesTable = sourceTable
        ' Setup must run after InitializeComponent, because it fills tblLayout.
        Setup(sourceTable)

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated

        Dim tb As TableDrillTextBox
        ' Index 1 is row 0, column 1, the first column operand, so the caret starts there with
        ' nothing selected.
        tb = TryCast(tblLayout.Controls(1), TableDrillTextBox)
        If tb IsNot Nothing Then
            tb.Focus()
            tb.SelectionStart = 0
            tb.SelectionLength = 0
        End If

    End Sub

    Private Sub Setup(sourceTable As MyMath.ValuesTable)

        ' Layout stays suspended while styles and all cells are added, and resumes once at the
        ' end.
        tblLayout.SuspendLayout()

        'Clear the table
        tblLayout.ColumnStyles.Clear()
        tblLayout.RowStyles.Clear()

        'Column
        tblLayout.ColumnCount = sourceTable.Columns
        For n As Integer = 0 To tblLayout.ColumnCount - 1
            tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
        Next
        ' Each column is 30 pixels plus 1 for a border, plus 1 more for the outer edge; for
        ' example, 5 columns give 5 * 31 + 1 = 156.
        tblLayout.Width = tblLayout.ColumnCount * 31 + 1

        'Row
        tblLayout.RowCount = sourceTable.Rows
        For n As Integer = 0 To tblLayout.RowCount - 1
            tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next
        tblLayout.Height = tblLayout.RowCount * 21 + 1

        'Sizing
        Dim wReq As Integer = tblLayout.Width + Me.Padding.Left + Me.Padding.Right + 15 + 15
        Dim hReq As Integer = tblLayout.Height + Me.Padding.Top + Me.Padding.Bottom + 31 + 15

        ' The border and title bar size is measured from the current form and added back, so the
        ' client area ends up exactly the required size.
        Dim wNonClient As Integer = Me.Width - Me.ClientRectangle.Width
        Dim hNonClient As Integer = Me.Height - Me.ClientRectangle.Height

        Me.Width = wReq + wNonClient
        Me.Height = hReq + hNonClient

        ' Cells are added row by row, and tblLayout.Controls keeps that order; the index here
        ' matches both the control index and the position in sourceTable.Cells.
        Dim index As Integer = 0
        For row As Integer = 0 To tblLayout.RowCount - 1
            For col As Integer = 0 To tblLayout.ColumnCount - 1
                'Add the cell
                Dim tb As New TableDrillTextBox(col, row, index)
                tb.Text = CStr(sourceTable.Cells(index).Value)
                AddHandler tb.KeyPress, AddressOf Me.MyTextBox_KeyPress
                AddHandler tb.Leave, AddressOf Me.MyTextBox_Leave
                tblLayout.Controls.Add(tb, col, row)
                index += 1
            Next
        Next

        ' Unlocks column 0 of rows 1 and onward, the row operands, at control index row *
        ' ColumnCount.
        For row As Integer = 1 To tblLayout.RowCount - 1
            Dim tbIndex As Integer = row * tblLayout.ColumnCount
            Dim tb As TableDrillTextBox
            tb = TryCast(tblLayout.Controls(tbIndex), TableDrillTextBox)
            If tb IsNot Nothing Then
                tb.ReadOnly = False
                tb.ForeColor = Color.Black
                tb.TabStop = True
            End If
        Next
        ' Unlocks row 0 of columns 1 and onward, the column operands, which sit at control index
        ' col.
        For col As Integer = 1 To tblLayout.ColumnCount - 1
            Dim tb As TableDrillTextBox
            tb = TryCast(tblLayout.Controls(col), TableDrillTextBox)
            If tb IsNot Nothing Then
                tb.ReadOnly = False
                tb.ForeColor = Color.Black
                tb.TabStop = True
            End If
        Next

        ' The corner cell shows the subtraction symbol instead of a number.
        Dim tbStart As TableDrillTextBox = TryCast(tblLayout.Controls(0), TableDrillTextBox)
        If tbStart IsNot Nothing Then
            tbStart.Text = My.Resources.SymbolSubtraction
            tbStart.ForeColor = Color.Black
        End If

        tblLayout.ResumeLayout()
        Utilities.PauseForEvents(50)

    End Sub

    ''' <summary>
    ''' Walks every cell in the same row-major order as Setup and writes each non-blank numeric text
    ''' into the matching ValuesTable cell. Cells that fail the test, such as the corner symbol,
    ''' keep their old value. Returns Nothing when an index runs past the end of an array.
    ''' </summary>
    Public Function UpdateValuesTable() As MyMath.ValuesTable

        Dim index As Integer
        Try
            For row As Integer = 0 To tblLayout.RowCount - 1
                For col As Integer = 0 To tblLayout.ColumnCount - 1
                    Dim tb As TableDrillTextBox
                    ' index starts at 0 and advances once per cell, so it tracks row * ColumnCount
                    ' + col.
                    tb = TryCast(tblLayout.Controls(index), TableDrillTextBox)
                    If tb IsNot Nothing Then
                        If tb.Text.Trim <> String.Empty Then
                            If IsNumeric(tb.Text) Then
                                Me.ValuesTable.Cells(index).Value = CInt(tb.Text)
                            End If
                        End If
                    End If
                    index += 1
                Next
            Next
            Return Me.ValuesTable
        Catch ex As IndexOutOfRangeException
            Exceptions.Handle(ex)
            Return Nothing
        Finally
            'do nothing
        End Try

    End Function

    ''' <summary>
    ''' Allows a key only when it is a number character or a control character such as Backspace;
    ''' every other key, the minus sign included, is swallowed.
    ''' </summary>
    Private Sub MyTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)

        Dim CanEnterChar As Boolean = True
        ' Comparing True with the test result makes each branch true exactly when the character
        ' test passes.
        If CanEnterChar = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf CanEnterChar = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Shared Leave handler for every cell.
    ''' </summary>
    Private Sub MyTextBox_Leave(sender As Object, e As System.EventArgs)

        Dim tb As TableDrillTextBox
        Dim result As Integer
        tb = DirectCast(sender, TableDrillTextBox)
        ' Text that does not parse as an Integer, blank text included, becomes "0", so the CInt
        ' calls in CalculateAnswers receive integer text.
        If Not Integer.TryParse(tb.Text, result) Then
            tb.Text = CStr(0)
        End If

        CalculateAnswers()

    End Sub

    ''' <summary>
    ''' For each inner cell, subtracts the row operand in column 0 from the column operand in row 0.
    ''' For example, a row operand of 3 and a column operand of 8 give 8 - 3 = 5.
    ''' </summary>
    Private Sub CalculateAnswers()

        Dim multiplicand As Integer, multiplier As Integer
        For row As Integer = 1 To Me.tblLayout.RowCount - 1
            Dim tbMultiplicand As TableDrillTextBox
            ' tbIndex is the control index of column 0 in this row; adding col gives the answer
            ' cell for that column.
            Dim tbIndex As Integer = row * Me.tblLayout.ColumnCount
            tbMultiplicand = TryCast(Me.tblLayout.Controls(tbIndex), TableDrillTextBox)
            If tbMultiplicand IsNot Nothing Then
                multiplicand = CInt(tbMultiplicand.Text)
            End If

            For col As Integer = 1 To Me.tblLayout.ColumnCount - 1
                Dim tbMultiplier As TableDrillTextBox
                tbMultiplier = TryCast(Me.tblLayout.Controls(col), TableDrillTextBox)
                If tbMultiplier IsNot Nothing Then
                    multiplier = CInt(tbMultiplier.Text)
                End If

                'now calculate answers
                Dim tbAnswer As TableDrillTextBox
                tbAnswer = TryCast(Me.tblLayout.Controls(col + tbIndex), TableDrillTextBox)
                tbAnswer.Text = CStr(multiplier - multiplicand)
            Next
        Next

    End Sub

End Class
