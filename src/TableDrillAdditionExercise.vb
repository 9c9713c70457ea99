' Adds an addition table drill to the TableExercise base. The exercise keeps a ValuesTable, fills
' in its sums with AddValues, shows it in a FlexTable with an addition picture in the corner, and
' writes it to XML. Edit opens TableDrillAdditionEditor, and only a confirmed dialog replaces the
' table and recalculates the solution. Clone copies the table, the flex table, the hints and the
' label, so the copy can be changed on its own.
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Xml

Public Class TableDrillAdditionExercise
    Inherits TableExercise

    Public Sub New(ByVal valuesTable As ValuesTable)
        Me.Name = "TableDrillAddition"
        Me.MyValuesTable = valuesTable
    End Sub

    Public Overrides Sub CalculateSolution()
        MyBase.MyValuesTable.AddValues()
    End Sub

    ''' <summary>
    ''' The flex table takes its size from the values table. A BadImageFormatException from the
    ''' corner picture is caught, so the table is still built without the picture.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        MyBase.MyFlexTable.Build(MyBase.MyValuesTable.Columns, MyBase.MyValuesTable.Rows)

        Try
            MyBase.MyFlexTable.Cells(0).AddPicture(My.Resources.addition)
        Catch ex As System.BadImageFormatException
        End Try

    End Sub

    ''' <summary>
    ''' The loop starts at 1 so the corner cell keeps its picture. Values get group separators, so
    ''' 1234 shows as "1,234" in an en-US culture.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, _
                                       ByVal color As Color, _
                                       ByVal keyColor As Color, _
                                       ByVal cellSize As Integer)
        Dim out As String = String.Empty

        For i As Integer = 1 To Me.MyValuesTable.Cells.Count - 1
            out = Me.MyValuesTable.Cells.Item(i).Value.ToString("###,##0", System.Globalization.CultureInfo.CurrentCulture)
            Me.MyFlexTable.Cells(i).Text = out
        Next

        Me.MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)

    End Sub

    ''' <summary>
    ''' The table data and then the hints go inside one Exercise element. A writer that is Nothing
    ''' is returned without anything being written.
    ''' </summary>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer IsNot Nothing Then
            writer.WriteStartElement("Exercise")
            writer = MyBase.MyValuesTable.WriteDataToXml(writer)
            writer = MyBase.MyHintsCollection.WriteDataToXml(writer)
            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' On Cancel the table is left as it was, because UpdateValuesTable runs only after OK. The
    ''' Using block disposes the dialog on every return path.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New TableDrillAdditionEditor(Me.MyValuesTable)

        editor.GroupBox1.Text = Me.ExerciseNumber.Text

        Dim myResult As DialogResult = editor.ShowDialog()
        If myResult = Windows.Forms.DialogResult.OK Then
            Dim updatedTable As ValuesTable = editor.UpdateValuesTable()
            If updatedTable Is Nothing Then
                Return False
            Else
                Me.MyValuesTable = updatedTable
                Me.CalculateSolution()
                Return True
            End If
        Else
            Return False
        End If
        End Using
    End Function

    Public Overrides Function Clone() As Object
        Dim myClone As TableDrillAdditionExercise = DirectCast(Me.MemberwiseClone(), TableDrillAdditionExercise)

        ' The values table, table, hints and label are cloned so that changing the copy's values
        ' or display does not change the original.
        myClone.MyValuesTable = DirectCast(Me.MyValuesTable.Clone(), MyMath.ValuesTable)
        myClone.MyFlexTable = DirectCast(Me.MyFlexTable.Clone(), Components.FlexTable)
        myClone.MyHintsCollection = DirectCast(Me.MyHintsCollection.Clone(), MySystem.Hints)
        myClone.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, Components.XLabel)

        Return myClone
    End Function

End Class
