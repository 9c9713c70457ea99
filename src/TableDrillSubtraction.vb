''' <summary>
''' Worksheet of Subtraction table drills: the top row holds the minuends, the first column the
''' subtrahends, and the student fills in each cell.
''' </summary>
Public Class TableDrillSubtraction
    Inherits TableDrill(Of TableDrillSubtractionExercise, TableDrillSubtractionMinuend, TableDrillSubtractionSubtrahend)

    Public Sub New()
        MyBase.New("TableDrillSubtraction", "Table Drills Subtraction", "Subtract the numbers.", "Minuend", "Subtrahend")
    End Sub

End Class
