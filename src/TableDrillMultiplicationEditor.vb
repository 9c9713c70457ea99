''' <summary>
''' Shows a multiplication table as a grid of text boxes, one per cell of a ValuesTable, and lets
''' the user change the header numbers while the products refresh. The constructor sizes the form
''' and builds the grid. Cells are added row by row, so the control at position i times Columns plus
''' j lines up with the table cell of the same index, and every method relies on that order. Leaving
''' a box turns it into an integer and recomputes all products; UpdateValuesTable copies numeric
''' texts back into the very table instance passed in.
''' </summary>
Public Class TableDrillMultiplicationEditor

    Public Property ValuesTable As MyMath.ValuesTable

    Public Sub New(ByVal valuesTable As MyMath.ValuesTable)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim font As Font = SystemFonts.MessageBoxFont
        Me.Font = New Font(font.Name, 9, font.Style)

        ' assign
        Me.ValuesTable = valuesTable

        Setup(valuesTable)
    End Sub

    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Position 0 is the corner symbol, so position 1 is the first column header, where the
        ' caret is placed at the start.
        Dim firstTextBox As TableDrillTextBox = TryCast(tblLayout.Controls(1), TableDrillTextBox)
        If firstTextBox IsNot Nothing Then
            firstTextBox.Focus()
            firstTextBox.SelectionStart = 0
            firstTextBox.SelectionLength = 0
        End If
    End Sub

    Private Sub Setup(ByVal valuesTable As MyMath.ValuesTable)

        tblLayout.SuspendLayout()

        ' initialize
        tblLayout.ColumnStyles.Clear()
        tblLayout.RowStyles.Clear()

        ' prepare cells
        tblLayout.ColumnCount = valuesTable.Columns
        For i As Integer = 0 To tblLayout.ColumnCount - 1
            tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
        Next
        ' Each column takes 30 pixels plus one, plus one more overall, so 5 columns give 156
        ' pixels; rows use 20 plus one in the same way.
        tblLayout.Width = (tblLayout.ColumnCount * 31) + 1

        tblLayout.RowCount = valuesTable.Rows
        For i As Integer = 0 To tblLayout.RowCount - 1
            tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next
        tblLayout.Height = (tblLayout.RowCount * 21) + 1

        ' resize form ***********************************************************
        ' If we add padding to the form or have borders, adjust form size. For example, if padding is 10 on each side, then width and height are increased by 20.

        ' the form should be the width of the tablelayout
        Dim formWidth As Integer = tblLayout.Width + Me.Padding.Left + Me.Padding.Right + 15 + 15
        Dim formHeight As Integer = tblLayout.Height + Me.Padding.Top + Me.Padding.Bottom + 31 + 15

        ' The gap between outer size and client area is the border and title bar; adding it makes
        ' the client area, not the window, fit the table, padding and fixed margins.
        Dim addWidth As Integer = Me.Width - ClientRectangle.Width
        Dim addHeight As Integer = Me.Height - ClientRectangle.Height

        Me.Width = formWidth + addWidth
        Me.Height = formHeight + addHeight

        ' prepare cells **********************************************************
        Dim cellIndex As Integer = 0
        For i As Integer = 0 To tblLayout.RowCount - 1
            For j As Integer = 0 To tblLayout.ColumnCount - 1
                ' set the text, style, and properties
                Dim myTextBox As New TableDrillTextBox(j, i, cellIndex)

                myTextBox.Text = valuesTable.Cells(cellIndex).Value

                ' wireup
                AddHandler myTextBox.KeyPress, AddressOf TextBox_KeyPress
                AddHandler myTextBox.Leave, AddressOf MyTextBox_Leave

                ' add textbox to tableLayoutPanel
                tblLayout.Controls.Add(myTextBox, j, i)
                cellIndex += 1
            Next j
        Next i

        ' unlock the top row of numbers and leftmost column of numbers
        For i As Integer = 1 To tblLayout.RowCount - 1
            ' unlock leftmost number
            Dim index As Integer = (i * tblLayout.ColumnCount)
            ' Row i starts at position i times Columns, so this is that row's header in column 0;
            ' with the next loop, only row 0 and column 0 are made editable and Tab-reachable
            ' here.
            Dim ctr As TableDrillTextBox = TryCast(tblLayout.Controls(index), TableDrillTextBox)
            If ctr IsNot Nothing Then
                ctr.ReadOnly = False
                ctr.ForeColor = Color.Black
                ctr.TabStop = True
            End If
        Next

        For j As Integer = 1 To tblLayout.ColumnCount - 1
            ' unlock top number
            Dim ctr As TableDrillTextBox = TryCast(tblLayout.Controls(j), TableDrillTextBox)
            If ctr IsNot Nothing Then
                ctr.ReadOnly = False
                ctr.ForeColor = Color.Black
                ctr.TabStop = True
            End If
        Next

        ' add X to upper left cell
        Dim textbox As TableDrillTextBox = TryCast(tblLayout.Controls(0), TableDrillTextBox)
        If textbox IsNot Nothing Then
            ' The corner shows the multiplication symbol instead of a number, which
            ' UpdateValuesTable later skips because it is not numeric.
            textbox.Text = My.Resources.SymbolMultiplication
            textbox.ForeColor = Color.Black
        End If

        tblLayout.ResumeLayout()

        Utilities.PauseForEvents(50)
    End Sub

    Public Function UpdateValuesTable() As MyMath.ValuesTable
        Dim index As Integer

        Try
            For i As Integer = 0 To tblLayout.RowCount - 1
                For j As Integer = 0 To tblLayout.ColumnCount - 1
                    Dim myTextBox As TableDrillTextBox = TryCast(tblLayout.Controls(index), TableDrillTextBox)
                    If myTextBox IsNot Nothing Then
                        ' Blank or non-numeric boxes, such as the corner, leave the table cell as
                        ' it was.
                        If myTextBox.Text.Trim <> String.Empty Then
                            If IsNumeric(myTextBox.Text) Then
                                ValuesTable.Cells(index).Value = CInt(myTextBox.Text)
                            End If
                        End If
                    End If
                    index += 1
                Next j
            Next i
            Return ValuesTable
        Catch ex As IndexOutOfRangeException
            ' An index past either collection ends the copy; the caller gets Nothing, while cells
            ' already written stay changed in the shared table.
            Exceptions.Handle(ex)
            Return Nothing
        Finally
        End Try

    End Function

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' 1,2,3,4,5,6,7,8,9,0,BackSpace,Delete,Up Arrow,Down Arrow,Left Arrow,Right Arrow,Enter
        Dim isNumber As Boolean = Char.IsNumber(e.KeyChar)
        ' Char.IsNumber also accepts non-ASCII digits, which Integer.TryParse rejects so the Leave
        ' handler resets them to 0; the minus sign is swallowed, so negatives cannot be typed.
        If isNumber = True Then
            e.Handled = False
            Exit Sub
        End If

        Dim isCommand As Boolean = Char.IsControl(e.KeyChar)
        If isCommand = True Then
            e.Handled = False
            Exit Sub
        End If

        e.Handled = True
    End Sub

    Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs)
        ' If user leaves blank, set to zero.
        Dim myTxtBox As TableDrillTextBox = DirectCast(sender, TableDrillTextBox)
        Dim result As Integer
        ' Empty or unparseable text becomes 0, which keeps the CInt calls in CalculateAnswers from
        ' failing on a blank header.
        If Not Integer.TryParse(myTxtBox.Text, result) Then
            myTxtBox.Text = CStr(0)
        End If

        CalculateAnswers()
    End Sub

    Private Sub CalculateAnswers()
        Dim multiplicand As Integer
        Dim multiplier As Integer
        Dim myTextBox As TableDrillTextBox
        Dim index As Integer
        ' Each body cell gets its row header times its column header: with 4 columns, row 2's
        ' header sits at position 8 and column 3's at 3, so position 11 receives, for headers 3
        ' and 4, the value 12.
        For i As Integer = 1 To tblLayout.RowCount - 1
            index = (i * tblLayout.ColumnCount)
            myTextBox = TryCast(tblLayout.Controls(index), TableDrillTextBox)
            If myTextBox IsNot Nothing Then
                multiplicand = CInt(myTextBox.Text)
            End If
            For j As Integer = 1 To tblLayout.ColumnCount - 1
                myTextBox = TryCast(tblLayout.Controls(j), TableDrillTextBox)
                If myTextBox IsNot Nothing Then
                    multiplier = CInt(myTextBox.Text)
                End If

                myTextBox = TryCast(tblLayout.Controls(j + index), TableDrillTextBox)
                myTextBox.Text = CStr(multiplier * multiplicand)
            Next
        Next
    End Sub
End Class
