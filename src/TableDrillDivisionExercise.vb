''' <summary>
''' Division table drill exercise built on TableExercise: it holds a ValuesTable, fills in the
''' quotients with DivideValues and renders them in a FlexTable whose corner cell shows a division
''' picture. CreateStructure builds the grid, and RefreshStructureFormat writes each quotient and
''' any remainder into it. Edit lets the user change the headers in a TableDrillDivisionEditor and
''' recalculates on OK. WriteXml and Clone carry the values table and hints along.
''' </summary>
Public Class TableDrillDivisionExercise
    Inherits TableExercise

    Public Sub New(ByVal valuesTable As MyMath.ValuesTable)
        MyBase.New()
        Me.Name = "TableDrillDivision"
        Me.MyValuesTable = valuesTable
    End Sub

    Public Overrides Sub CalculateSolution()
        MyValuesTable.DivideValues()
    End Sub

    Public Overrides Sub CreateStructure()
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
        ' A picture that fails to load with BadImageFormatException is ignored, leaving the grid
        ' built without it.
        Try
            'format first cell
            MyFlexTable.Cells.Item(0).AddPicture(My.Resources.division)
        Catch ex As BadImageFormatException
            'do nothing
        End Try
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        Dim text As String = String.Empty

        ' Starts at 1 because cell 0 holds the division picture. A nonzero remainder goes on a
        ' second line, e.g. value 4 with remainder 2 becomes 4, a line break, then r2.
        For ctr As Integer = 1 To MyValuesTable.Cells.Count - 1
            If MyValuesTable.Cells.Item(ctr).Remainder = 0 Then
                text = CStr(MyValuesTable.Cells.Item(ctr).Value)
            Else
                text = CStr(MyValuesTable.Cells.Item(ctr).Value) & ControlChars.NewLine & "r" & CStr(MyValuesTable.Cells.Item(ctr).Remainder)
            End If
            MyFlexTable.Cells.Item(ctr).Text = text
        Next
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' A Nothing writer is returned unchanged and nothing is written.
        If writer IsNot Nothing Then
            writer.WriteStartElement("Exercise")
            ' The table and then the hints are written inside one Exercise element, each call
            ' returning the writer used by the next.
            writer = MyValuesTable.WriteDataToXml(writer)
            writer = MyHintsCollection.WriteDataToXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Overrides Function Edit() As Boolean
        Using editor As New TableDrillDivisionEditor(MyValuesTable)

        editor.GroupBox1.Text = Me.ExerciseNumber.Text
        Dim dlg As DialogResult = editor.ShowDialog()
        If dlg = DialogResult.OK Then
            Dim updated As MyMath.ValuesTable = editor.UpdateValuesTable()
            ' When the copy back fails, Edit returns False without recalculating.
            If updated Is Nothing Then Return False
            MyValuesTable = updated
            ' The solution is recomputed from the edited headers so the stored quotients match
            ' them.
            CalculateSolution()
            Return True
        End If
        Return False
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' The values table is copied too, so the copy and the original do not share it.
        Dim c As TableDrillDivisionExercise = CType(MemberwiseClone(), TableDrillDivisionExercise)   'create a shallow copy
        c.MyValuesTable = CType(Me.MyValuesTable.Clone, MyMath.ValuesTable)
        ' The flex table, hints and exercise number label are replaced by their own clones as
        ' well.
        c.MyFlexTable = CType(Me.MyFlexTable.Clone, Components.FlexTable)
        c.MyHintsCollection = CType(Me.MyHintsCollection.Clone, MySystem.Hints)
        c.ExerciseNumber = CType(Me.ExerciseNumber.Clone, Components.XLabel)
        Return c
    End Function

End Class
