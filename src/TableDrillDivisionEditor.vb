''' <summary>
''' Dialog that shows a division drill table as a grid of text boxes, one per cell of a ValuesTable,
''' added row by row. Setup builds the grid and sizes the form from the table's dimensions. It makes
''' the top row and the first column editable, except the corner cell, which shows the division
''' format. Each box accepts only digits and control keys. Leaving a box normalises its text and
''' reruns CalculateAnswers, which fills every inner cell with the integer quotient of its column
''' header divided by its row header. UpdateValuesTable copies the numeric texts back into the table
''' by the same row-major index.
''' </summary>
Public Class TableDrillDivisionEditor

    Public Property ValuesTable As MyMath.ValuesTable

    Public Sub New(ByVal valuesTable As MyMath.ValuesTable)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Get Windows Theme font
        Dim TheFont As Font = SystemFonts.MessageBoxFont
        ' Keeps the theme's message box font family and style but fixes the size at 9 points.
        Me.Font = New Font(TheFont.Name, 9.0!, TheFont.Style)

        '-- save data to hidden variables
        Me.ValuesTable = valuesTable

        ' Setup reads cell values by linear index, so the table's Cells must hold at least Rows
        ' times Columns entries.
        Setup(valuesTable)

    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Boxes are added row by row, so Controls.Item(1) is the box at column 1 of the top row,
        ' the first editable header. The caret goes to its start with nothing selected.
        Dim textbox As TableDrillTextBox = TryCast(tblLayout.Controls.Item(1), TableDrillTextBox)
        If textbox IsNot Nothing Then
            textbox.Focus()
            textbox.SelectionStart = 0
            textbox.SelectionLength = 0
        End If
    End Sub

    Private Sub Setup(ByVal table As MyMath.ValuesTable)
        Dim ctr As Integer
        Dim ctr0 As Integer
        Dim ctr1 As Integer
        Dim ctr2 As Integer
        Dim count As Integer
        Dim currentRow As Integer
        Dim currentCol As Integer

        tblLayout.SuspendLayout()
        tblLayout.ColumnStyles.Clear()
        tblLayout.RowStyles.Clear()
        tblLayout.ColumnCount = table.Columns
        For ctr = 0 To tblLayout.ColumnCount - 1
            tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0F))
        Next

        ' Each 30-pixel column is counted as 31 plus one extra pixel, e.g. 5 columns give a width
        ' of 156. Rows use 20-pixel heights counted as 21 plus one in the same way.
        tblLayout.Width = tblLayout.ColumnCount * 31 + 1

        tblLayout.RowCount = table.Rows
        For ctr = 0 To tblLayout.RowCount - 1
            tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0F))
        Next
        tblLayout.Height = tblLayout.RowCount * 21 + 1
        '-- Adjust this form
        ctr0 = tblLayout.Width + Me.Padding.Left + Me.Padding.Right + 15 + 15
        ctr1 = tblLayout.Height + Me.Padding.Top + Me.Padding.Bottom + 31 + 15
        ctr = Me.Width - Me.ClientRectangle.Width
        ctr2 = Me.Height - Me.ClientRectangle.Height
        ' ctr0 and ctr1 are the wanted client width and height: the table plus padding plus fixed
        ' margins of 30 and 46 pixels. Adding the current gap between outer size and client area
        ' sizes the whole form so its client area matches.
        Me.Width = ctr0 + ctr
        Me.Height = ctr1 + ctr2

        '-- add textboxes where paramters=(Column, Row)
        For currentRow = 0 To tblLayout.RowCount - 1
            For currentCol = 0 To tblLayout.ColumnCount - 1
                ' count tracks the linear index row * Columns + column, so each box gets the value
                ' of the matching table cell; e.g. with 4 columns the box at row 2, column 3 gets
                ' cell 11.
                Dim textbox As New TableDrillTextBox(currentCol, currentRow, count)
                textbox.Text = table.Cells(count).Value
                AddHandler textbox.KeyPress, AddressOf TextBox_KeyPress
                AddHandler textbox.Leave, AddressOf MyTextBox_Leave
                tblLayout.Controls.Add(textbox, currentCol, currentRow)


                count += 1
            Next
        Next

        '-- enable textboxes in the first column
        For ctr = 1 To tblLayout.RowCount - 1
            ' Because boxes were added row by row, the first-column box of row ctr sits at control
            ' index ctr * ColumnCount. Starting at 1 leaves the corner cell out.
            ctr2 = ctr * tblLayout.ColumnCount
            Dim textbox As TableDrillTextBox = TryCast(tblLayout.Controls.Item(ctr2), TableDrillTextBox)
            If textbox IsNot Nothing Then
                textbox.ReadOnly = False
                textbox.ForeColor = Color.Black
                textbox.TabStop = True
            End If
        Next

        '-- enable textboxes in first row
        For currentCol = 1 To tblLayout.ColumnCount - 1
            ' In the top row the control index equals the column number, and starting at 1 again
            ' skips the corner.
            Dim textbox As TableDrillTextBox = TryCast(tblLayout.Controls.Item(currentCol), TableDrillTextBox)
            If textbox IsNot Nothing Then
                textbox.ReadOnly = False
                textbox.ForeColor = Color.Black
                textbox.TabStop = True
            End If
        Next

        '-- add horizontal division format
        Dim firstTextbox As TableDrillTextBox = TryCast(tblLayout.Controls.Item(0), TableDrillTextBox)
        If firstTextbox IsNot Nothing Then
            firstTextbox.Text = MyMath.Utilities.GetHorizontalDivisionFormat()
            firstTextbox.ForeColor = Color.Black
        End If
        tblLayout.ResumeLayout()
        Utilities.PauseForEvents(50)
    End Sub

    ''' <summary>
    ''' Walks the boxes in the same row-major order as Setup, so control index and cell index stay
    ''' equal. Blank or non-numeric text leaves that cell's value unchanged. Returns the ValuesTable
    ''' held by this form after writing into it. If an IndexOutOfRangeException is raised, it is
    ''' passed to Exceptions.Handle and Nothing is returned, which Edit treats as a failed edit.
    ''' </summary>
    Public Function UpdateValuesTable() As MyMath.ValuesTable
        Dim index As Integer
        Dim ctr0 As Integer
        Dim ctr1 As Integer

        Try
            For ctr0 = 0 To tblLayout.RowCount - 1
                For ctr1 = 0 To tblLayout.ColumnCount - 1
                    Dim textbox As TableDrillTextBox = TryCast(tblLayout.Controls.Item(index), TableDrillTextBox)
                    If textbox IsNot Nothing Then
                        If textbox.Text.Trim <> String.Empty Then
                            If IsNumeric(textbox.Text) Then
                                ValuesTable.Cells.Item(index).Value = CInt(textbox.Text)
                            End If
                        End If
                    End If
                    index += 1
                Next
            Next
            Return ValuesTable
        Catch ex As IndexOutOfRangeException
            Exceptions.Handle(ex)
            Return Nothing
        Finally
        End Try
    End Function

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        Const NumericOnly As Boolean = True

        ' With NumericOnly fixed at True, a key passes through when it is a digit or a control
        ' character such as Backspace. Any other key is swallowed by setting Handled.
        If NumericOnly = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf NumericOnly = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub


    Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs)
        'disallow zero but only in the first column
        'disallow empty textboxes

        Dim textbox As TableDrillTextBox = CType(sender, TableDrillTextBox)
        Dim Value As Integer
        ' The zero resource text is replaced by the one resource text before parsing. Text that
        ' still does not parse as an Integer becomes 1, so the box just left holds an integer when
        ' CalculateAnswers converts the headers with CInt.
        If textbox.Text.Trim = My.Resources.NumericValue0 Then
            textbox.Text = My.Resources.NumericValue1
        End If
        If Integer.TryParse(textbox.Text, Value) = False Then
            textbox.Text = 1
        End If
        ' A first-column box supplies the divisor, so a literal 0 there is turned into 1.
        If textbox.Column = 0 AndAlso textbox.Text = CStr(0) Then
            textbox.Text = 1
        End If
        CalculateAnswers()
    End Sub

    ''' <summary>
    ''' Recomputes every inner cell from the current headers. For row r and column c, the divisor is
    ''' the first-column box at index r * ColumnCount and the dividend is the top-row box at index
    ''' c. For example, with 4 columns, a dividend of 12 in column 3 and a divisor of 5 in row 2
    ''' give 12 \ 5 = 2 in box 11, and the remainder is dropped. A cell keeps its text when either
    ''' number is 0.
    ''' </summary>
    Private Sub CalculateAnswers()
        Dim firstNumber As Integer
        Dim secondNumber As Integer
        For ctr As Integer = 1 To tblLayout.RowCount - 1
            Dim firstColumnPosition As Integer = ctr * tblLayout.ColumnCount
            Dim textbox As TableDrillTextBox = TryCast(tblLayout.Controls.Item(firstColumnPosition), TableDrillTextBox)
            If textbox IsNot Nothing Then
                firstNumber = CInt(textbox.Text)
            End If
            For ctr2 As Integer = 1 To tblLayout.ColumnCount - 1
                textbox = TryCast(tblLayout.Controls.Item(ctr2), TableDrillTextBox)
                If textbox IsNot Nothing Then
                    secondNumber = CInt(textbox.Text)
                End If
                textbox = TryCast(tblLayout.Controls.Item(ctr2 + firstColumnPosition), TableDrillTextBox)
                If (secondNumber <> 0) And (firstNumber <> 0) Then
                    textbox.Text = secondNumber \ firstNumber
                End If
            Next
        Next
    End Sub
End Class
