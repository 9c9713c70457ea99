''' <summary>
''' A table-drill exercise whose solution subtracts the values in its values table. CreateStructure
''' builds the flex table from the table's column and row counts and puts the subtraction picture in
''' cell 0. RefreshStructureFormat then copies each values-table cell into the matching flex cell as
''' text, starting at index 1 so cell 0 keeps its picture, and refreshes the formatting. Edit opens
''' an editor on the values table. On OK with a non-null result, it replaces the table and
''' recalculates the solution before returning True.
''' </summary>
Public Class TableDrillSubtractionExercise
    Inherits TableExercise

    ' Constructor
    Public Sub New(ByVal valuesTable As MyMath.ValuesTable)
        Name = "TableDrillSubtraction"
        MyValuesTable = valuesTable
    End Sub

    Public Overrides Sub CalculateSolution()
        MyValuesTable.SubtractValues()
    End Sub

    Public Overrides Sub CreateStructure()
        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)
        ' If adding the picture throws BadImageFormatException, the exception is caught, so the
        ' table is still built, only without the picture.
        Try
            MyFlexTable.Cells(0).AddPicture(My.Resources.subtraction)
        Catch ex As BadImageFormatException
            'do nothing
        End Try
    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        ' Assumes the flex table has at least as many cells as the values table, since both are
        ' indexed with the same i.
        For i As Integer = 1 To MyValuesTable.Cells.Count - 1
            MyFlexTable.Cells(i).Text = CStr(MyValuesTable.Cells(i).Value)
        Next
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub

    Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("Exercise")
            ' Each write call returns a writer, which is kept for the next step; values and hints
            ' end up inside one Exercise element.
            writer = MyValuesTable.WriteDataToXml(writer)
            writer = MyHintsCollection.WriteDataToXml(writer)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Overrides Function Edit() As Boolean
        ' Using disposes the editor on every return path, including the False returns.
        Using newChild As New TableDrillSubtractionEditor(MyValuesTable)
        newChild.GroupBox1.Text = ExerciseNumber.Text
        Dim DialogResult As DialogResult = newChild.ShowDialog
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            Dim updated As MyMath.ValuesTable = newChild.UpdateValuesTable
            If updated Is Nothing Then
                Return False
            Else
                MyValuesTable = updated
                CalculateSolution()
                Return True
            End If
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        ' The values table, flex table, hints and exercise number are cloned separately, so the
        ' copy shares none of them with the original.
        Dim TDSE As TableDrillSubtractionExercise = DirectCast(MemberwiseClone(), TableDrillSubtractionExercise)
        TDSE.MyValuesTable = DirectCast(MyValuesTable.Clone, MyMath.ValuesTable)
        TDSE.MyFlexTable = DirectCast(MyFlexTable.Clone, Components.FlexTable)
        TDSE.MyHintsCollection = DirectCast(MyHintsCollection.Clone, MySystem.Hints)
        TDSE.ExerciseNumber = DirectCast(ExerciseNumber.Clone, Components.XLabel)
        Return TDSE
    End Function

End Class
