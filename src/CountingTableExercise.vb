''' <summary>
''' Shows a counting sequence as a grid and lets the user edit it. The values table holds the
''' numbers and the flex table shows them. CreateStructure sizes the grid from the values table's
''' columns and rows. RefreshStructureFormat then copies each value into the matching cell as
''' formatted text and redraws. Edit changes the count-from, count-by and instructions through a
''' dialog. Clone gives the copy its own tables, hints and number label.
''' </summary>
Public Class CountingTableExercise
    Inherits TableExercise

    ''' <summary>
    ''' Whether the first and last cells show their values; it takes effect only on the next
    ''' RefreshStructureFormat.
    ''' </summary>
    Private m_showFirstLast As Boolean

    '------------------------------------------------------------
  Public Sub New(ByVal valuesTable As MyMath.ValuesTable, ByVal showFirstLast As Boolean)
    Name = "CountingTable"
    MyValuesTable = valuesTable
    m_showFirstLast = showFirstLast
  End Sub
    '------------------------------------------------------------
    Public Overrides Sub CreateStructure()
        '---RE(in)CREATE CELLS and TABLEs

        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)

    End Sub
    '------------------------------------------------------------
    Public Overrides Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal color As Drawing.Color, _
                             ByVal keyColor As Drawing.Color, ByVal cellSize As Integer)

        '---Assign Values and apply viewable format/color/etc.
        Dim value As String = String.Empty
        For i As Integer = 0 To MyValuesTable.Cells.Count - 1

            ' With a current culture that uses commas, 12345 becomes "12,345" and 0 stays "0".
            ' Cells are matched by index, so the flex table needs at least as many cells as the
            ' values table.
            value = MyValuesTable.Cells(i).Value.ToString("###,##0", Globalization.CultureInfo.CurrentCulture)
            MyFlexTable.Cells(i).Text = value

        Next i

        ' When showFirstLast is False, the two end cells are flagged as answers. With only one
        ' cell, both lines set the same cell.
        MyFlexTable.Cells(0).Answer = Not m_showFirstLast
        MyFlexTable.Cells(MyFlexTable.Cells.Count - 1).Answer = Not m_showFirstLast

        '---Refresh the Cells.
        MyFlexTable.Refresh(font, color, keyColor, cellSize, MyValuesTable.Instructions)

    End Sub
    '------------------------------------------------------------
  Public Sub ApplyShowFirstLast(ByVal showFirstLast As Boolean)
    ' This only stores the flag, so call RefreshStructureFormat afterwards to see the change.
    m_showFirstLast = showFirstLast

  End Sub
  '------------------------------------------------------------
  Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' A null writer is returned unchanged and nothing is written. Otherwise the values table
        ' and then the hints go inside one Exercise element.
        If writer IsNot Nothing Then
            writer.WriteStartElement("Exercise")

            writer = MyValuesTable.WriteDataToXml(writer)
            writer = MyHintsCollection.WriteDataToXml(writer)

            writer.WriteEndElement()
        End If

        Return writer
    End Function
    '------------------------------------------------------------
    Public Overrides Function Edit() As Boolean
    Using editor As New CountingTableEditor
    editor.GroupBox1.Text = ExerciseNumber.Text
    editor.TextBox1.Text = CStr(MyValuesTable.CountFrom)
    editor.TextBox2.Text = CStr(MyValuesTable.CountBy)
    editor.TextBox3.Text = MyValuesTable.Instructions
    Dim result As DialogResult = editor.ShowDialog

    If result = System.Windows.Forms.DialogResult.OK Then
      ' Nothing changes unless the user clicks OK and the count-from box is not empty. CInt throws
      ' if the text is not a number.
      If Not editor.TextBox1.Text = String.Empty Then
        Dim countFrom As Integer = CInt(editor.TextBox1.Text.Trim)
        Dim countBy As Integer = CInt(editor.TextBox2.Text.Trim)
        Dim instructions As String = editor.TextBox3.Text.Trim

        MyValuesTable.SetCountingValues(countFrom, countBy, instructions)
        Return True

      End If
    End If
    End Using
    Return False

  End Function
  '------------------------------------------------------------
  Public Overrides Function Clone() As Object
    ' After MemberwiseClone, the values table, flex table, hints and number label are replaced
    ' with clones, so the original and the copy share none of them.
    Dim newTable As CountingTableExercise = CType(Me.MemberwiseClone(), CountingTableExercise)
    newTable.MyValuesTable = CType(MyValuesTable.Clone, MyMath.ValuesTable)


    newTable.MyFlexTable = CType(MyFlexTable.Clone, Components.FlexTable)
    newTable.MyHintsCollection = CType(MyHintsCollection.Clone, MySystem.Hints)        '---Make a clone of it.
        newTable.ExerciseNumber = CType(ExerciseNumber.Clone(), Components.XLabel)

        Return newTable
    End Function
    '------------------------------------------------------------

End Class
