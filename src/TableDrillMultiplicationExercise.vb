Imports System.IO
Imports System.Windows.Forms
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MySystem
Imports ZallaLor.MathResourceStudio6.MyMath

''' <summary>
''' A table exercise whose cells form a multiplication grid. The headers are edited through
''' TableDrillMultiplicationEditor.
''' </summary>
Public Class TableDrillMultiplicationExercise
    Inherits TableExercise

#Region "Constructors"

    ''' <summary>
    ''' Created for automatic generation.
    ''' </summary>
    ''' <remarks>
    ''' Needed for automatic generation.
    ''' </remarks>
    Public Sub New(ByVal valuesTable As MyMath.ValuesTable)
        Name = "TableDrillMultiplication"
        MyValuesTable = valuesTable
    End Sub

#End Region

#Region "Members Subs and Functions"

    ''' <summary>
    ''' Calculates solution. 
    ''' </summary>
    Public Overrides Sub CalculateSolution()
        ' Edit calls this after the dialog closes with OK, so the stored products follow the
        ' edited factors.
        MyValuesTable.MultiplyValues()
    End Sub

    ''' <summary>
    ''' Build the flextable, set structure, pictures, and text.
    ''' </summary>
    Public Overrides Sub CreateStructure()

        MyFlexTable.Build(MyValuesTable.Columns, MyValuesTable.Rows)

        ' set first cell with picture
        Try
            ' If the resource is not a valid image, cell 0 stays without a picture and building
            ' goes on.
            MyFlexTable.Cells(0).AddPicture(My.Resources.multiplication)
        Catch ex As BadImageFormatException
            ' no image
        End Try

    End Sub

    Public Overrides Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal cellSize As Integer)
        Dim cellText As String = String.Empty
        ' store numbers in cells
        For index As Integer = 1 To MyValuesTable.Cells.Count - 1
            cellText = MyValuesTable.Cells(index).Value.ToString("###,##0", CultureInfo.CurrentCulture)
            MyFlexTable.Cells(index).Text = cellText
        Next

        ' refresh
        MyFlexTable.Refresh(font, color, keyColor, cellSize, String.Empty)
    End Sub

    ''' <summary>
    ''' Write exercise to XML file.
    ''' </summary>
    ''' <param name="writer"></param>
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As XmlTextWriter

        ' When writer is Nothing, nothing is written and Nothing is returned.
        If writer IsNot Nothing Then
            writer.WriteStartElement("Exercise")

            ' write the number set
            writer = MyValuesTable.WriteDataToXml(writer)
            ' write the hints
            writer = MyHintsCollection.WriteDataToXml(writer)

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Allows user to modify the exercise.
    ''' </summary>
    ''' <returns>True if modified.</returns>
    Public Overrides Function Edit() As Boolean
        Using dlg As New TableDrillMultiplicationEditor(MyValuesTable)
        dlg.GroupBox1.Text = ExerciseNumber.Text
        Dim result As Windows.Forms.DialogResult = dlg.ShowDialog
        If result = Windows.Forms.DialogResult.OK Then
            ' The dialog edits the same table instance. A Nothing result means the write-back
            ' failed, and MyValuesTable is then kept.
            Dim updated As MyMath.ValuesTable = dlg.UpdateValuesTable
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
        ' The values table, the flex table, the hints and the number label are copied, so the copy
        ' shares none of them with the original.
        Dim clonedExercise As TableDrillMultiplicationExercise = DirectCast(MemberwiseClone(), TableDrillMultiplicationExercise)
        clonedExercise.MyValuesTable = DirectCast(MyValuesTable.Clone, MyMath.ValuesTable)
        clonedExercise.MyFlexTable = DirectCast(MyFlexTable.Clone, FlexTable)
        clonedExercise.MyHintsCollection = DirectCast(MyHintsCollection.Clone, Hints)
        clonedExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone, XLabel)

        Return clonedExercise
    End Function

#End Region

End Class
