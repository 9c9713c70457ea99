''' <summary>
''' Worksheet of Multiplication table drills: the top row holds the multiplicands, the first column the
''' multipliers, and the student fills in each cell.
''' </summary>
Public Class TableDrillMultiplication
    Inherits TableDrill(Of TableDrillMultiplicationExercise, TableDrillMultiplicationMultiplicand, TableDrillMultiplicationMultiplier)

    Public Sub New()
        MyBase.New("TableDrillMultiplication", "Table Drills Multiplication", "Multiply the numbers.", "Multiplicand", "Multiplier")
    End Sub

End Class
