''' <summary>
''' Worksheet of Addition table drills: the top row holds the addends, the first column the
''' addends, and the student fills in each cell.
''' </summary>
Public Class TableDrillAddition
    Inherits TableDrill(Of TableDrillAdditionExercise, TableDrillAdditionAddend1, TableDrillAdditionAddend2)

    Public Sub New()
        MyBase.New("TableDrillAddition", "Table Drills Addition", "Add the numbers.", "Addend 1", "Addend 2")
    End Sub

End Class
