''' <summary>
''' Worksheet of Division table drills: the top row holds the dividends, the first column the
''' divisors, and the student fills in each cell.
''' </summary>
Public Class TableDrillDivision
    Inherits TableDrill(Of TableDrillDivisionExercise, TableDrillDivisionDividend, TableDrillDivisionDivisor)

    Public Sub New()
        MyBase.New("TableDrillDivision", "Table Drills Division", "Divide the numbers.", "Dividend", "Divisor")
    End Sub

End Class
