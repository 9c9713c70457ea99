' Shows an addition table as a grid of TableDrillTextBox cells in which the user edits the top row
' and the left column, and the body cells hold their sums. The constructor stores the ValuesTable
' and calls Setup, which sizes the form, creates one cell per table value in row-major order and
' puts the addition symbol in the corner. Leaving any cell turns text that is not an integer into
' 0 and recomputes every body cell. UpdateValuesTable copies the numeric text back into the same
' ValuesTable instance that was passed in.
Imports ZallaLor.MathResourceStudio6.MyMath
Public Class TableDrillAdditionEditor


#Region "Properties"
    Private _valuesTable As ValuesTable
    Public Property ValuesTable() As ValuesTable
        Set(ByVal value As ValuesTable)
            _valuesTable = value
        End Set
        Get
            Return _valuesTable
        End Get
    End Property
#End Region

#Region "Initialization"
    ''' <summary>
    ''' InitializeComponent must run before Setup because Setup works on tblLayout. The font is set
    ''' before Setup sizes the form.
    ''' </summary>
    Public Sub New(ByVal valuesTable As ValuesTable)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'set font -- avoids font inheritance bug
        Dim oFont As Font = System.Drawing.SystemFonts.MessageBoxFont
        Me.Font = New Font(oFont.Name, 9, oFont.Style)

        Me.ValuesTable = valuesTable
        Setup(valuesTable)

    End Sub

    ''' <summary>
    ''' Control index 1 is the first editable top-row cell, just right of the corner, so the dialog
    ''' opens with the caret at its start.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim myTextBox As TableDrillTextBox = TryCast(Me.tblLayout.Controls.Item(1), TableDrillTextBox)
        If myTextBox IsNot Nothing Then
            myTextBox.Focus()
            myTextBox.SelectionStart = 0
            myTextBox.SelectionLength = 0
        End If
    End Sub

    Private Sub Setup(ByVal valuesTable As ValuesTable)
        Me.tblLayout.SuspendLayout()
        Me.tblLayout.ColumnStyles.Clear()
        Me.tblLayout.RowStyles.Clear()

        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim Body As TableDrillTextBox
        Dim keyLocation As Integer

        ' Each column is 30 pixels wide, and the table width allows 31 per column plus 1, so 10
        ' columns give a table 311 pixels wide.
        Me.tblLayout.ColumnCount = valuesTable.Columns
        For i = 0 To Me.tblLayout.ColumnCount - 1
            Me.tblLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
        Next
        Me.tblLayout.Width = Me.tblLayout.ColumnCount * 31 + 1

        Me.tblLayout.RowCount = valuesTable.Rows
        For i = 0 To Me.tblLayout.RowCount - 1
            Me.tblLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 20))
        Next
        ' Rows are 20 pixels high and allowed 21 each plus 1, so 10 rows give a table 211 pixels
        ' high.
        Me.tblLayout.Height = Me.tblLayout.RowCount * 21 + 1

        '-- form/control's padding is not accommodated by its size
        '-- therfore, need to add padding to the overall size 
        '-- parent control padding           
        Dim aWidth As Integer = Me.tblLayout.Width + Me.Padding.Left + Me.Padding.Right + 15 + 15
        Dim aHeight As Integer = Me.tblLayout.Height + Me.Padding.Top + Me.Padding.Bottom + 31 + 15

        ' The border and title-bar size is measured as the form size minus the client size, so the
        ' client area ends up exactly aWidth by aHeight.
        Dim aNonClientWidth As Integer = Me.Width - Me.ClientRectangle.Width
        Dim aNonClientHeight As Integer = Me.Height - Me.ClientRectangle.Height
        Me.Width = aWidth + aNonClientWidth
        Me.Height = aHeight + aNonClientHeight


        'load body with values
        For i = 0 To Me.tblLayout.RowCount - 1
            For j = 0 To Me.tblLayout.ColumnCount - 1
                ' keyLocation starts at 0 and counts in row-major order, so the cell at row i and
                ' column j has index i * Columns + j in both the ValuesTable and the control
                ' collection. With 4 columns, row 2 and column 3 give index 11.
                Body = New TableDrillTextBox(j, i, keyLocation)

                Body.Text = CStr(valuesTable.Cells.Item(keyLocation).Value)
                AddHandler Body.KeyPress, AddressOf MyTextBox_KeyPress
                AddHandler Body.Leave, AddressOf MyTextBox_Leave
                Me.tblLayout.Controls.Add(Body, j, i)
                keyLocation += 1
            Next
        Next

        ' Index i * ColumnCount is the first cell of row i, so this loop unlocks the left column
        ' below the corner.
        For i = 1 To Me.tblLayout.RowCount - 1
            n = i * Me.tblLayout.ColumnCount
            Body = TryCast(Me.tblLayout.Controls.Item(n), TableDrillTextBox)
            If Body IsNot Nothing Then
                Body.ReadOnly = False
                Body.ForeColor = Color.Black
                Body.TabStop = True
            End If
        Next
        ' Indexes 1 through ColumnCount - 1 are the top row after the corner.
        For j = 1 To Me.tblLayout.ColumnCount - 1
            Body = TryCast(Me.tblLayout.Controls.Item(j), TableDrillTextBox)
            If Body IsNot Nothing Then
                Body.ReadOnly = False
                Body.ForeColor = Color.Black
                Body.TabStop = True
            End If
        Next
        ' The corner shows the addition symbol, and UpdateValuesTable skips that cell because its
        ' text is not numeric.
        Body = TryCast(Me.tblLayout.Controls.Item(0), TableDrillTextBox)
        If Body IsNot Nothing Then
            Body.Text = My.Resources.SymbolAddition
            Body.ForeColor = Color.Black
        End If
        Me.tblLayout.ResumeLayout()
        Utilities.PauseForEvents(50)
    End Sub

#End Region


    ''' <summary>
    ''' Cells that are blank or not numeric keep their existing table value. Because the constructor
    ''' stored the caller's table, the caller's object is changed in place and then returned.
    ''' </summary>
    Public Function UpdateValuesTable() As ValuesTable
        Dim i As Integer
        Dim j As Integer
        Dim keyLocation As Integer
        Dim myTextBox As TableDrillTextBox

        For i = 0 To Me.tblLayout.RowCount - 1
            For j = 0 To Me.tblLayout.ColumnCount - 1
                myTextBox = TryCast(Me.tblLayout.Controls.Item(keyLocation), TableDrillTextBox)
                If myTextBox IsNot Nothing Then

                    If myTextBox.Text.Trim() <> String.Empty Then
                        If IsNumeric(myTextBox.Text) Then
                            ValuesTable.Cells.Item(keyLocation).Value = CInt(myTextBox.Text)
                        End If
                    End If


                End If
                keyLocation += 1
            Next
        Next

        Return ValuesTable
    End Function

    ''' <summary>
    ''' Only number characters and control characters such as Backspace get through. A minus sign is
    ''' rejected, so a negative value cannot be typed.
    ''' </summary>
    Private Sub MyTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        Dim answerVal As Boolean = True

        If Char.IsNumber(e.KeyChar) = answerVal Then
            e.Handled = False
        ElseIf Char.IsControl(e.KeyChar) = answerVal Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Every time focus leaves any cell, the whole body is recomputed. The text is forced to an
    ''' integer first, so the CInt calls in CalculateAnswers get parsable header text.
    ''' </summary>
    Private Sub MyTextBox_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim tempValue As Integer
        Dim myTextBox As TableDrillTextBox
        myTextBox = CType(sender, TableDrillTextBox)
        If Not Integer.TryParse(myTextBox.Text, tempValue) Then
            myTextBox.Text = CStr(0)
        End If
        CalculateAnswers()
    End Sub

    ''' <summary>
    ''' Each body cell becomes its row's left-column value plus its column's top-row value. For
    ''' example, a row header of 3 and a column header of 5 give 8 at index j + n.
    ''' </summary>
    Private Sub CalculateAnswers()
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim temp1, temp2, temp3 As Integer
        Dim MyTextBox As TableDrillTextBox

        For i = 1 To Me.tblLayout.RowCount - 1
            n = i * Me.tblLayout.ColumnCount

            MyTextBox = TryCast(Me.tblLayout.Controls.Item(n), TableDrillTextBox)
            If MyTextBox IsNot Nothing Then
                temp1 = CInt(MyTextBox.Text)
            End If

            For j = 1 To Me.tblLayout.ColumnCount - 1
                MyTextBox = TryCast(Me.tblLayout.Controls.Item(j), TableDrillTextBox)
                If MyTextBox IsNot Nothing Then
                    temp2 = CInt(MyTextBox.Text)
                End If
                MyTextBox = TryCast(Me.tblLayout.Controls.Item(j + n), TableDrillTextBox)
                temp3 = temp2 + temp1
                MyTextBox.Text = CStr(temp3)
            Next
        Next
    End Sub

End Class
