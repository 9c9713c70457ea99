Namespace Properties.Editors
' The list editors. Each one only names the choices that its properties can hold; EditorList
' drops them down and returns the checked ones as a pipe list.

#Region "Counts"
''' <summary>
''' Numbers of addends or values per exercise (MultipleAddends.Addends, CircleNumbers.Numbers and
''' OrderingNumbers.Numbers): 2 to 10.
''' </summary>
Public Class EditorAddends
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(2, 10)
        End Get
    End Property
End Class

''' <summary>
''' Numbers of values in each set of MeanMedianMode: 3 to 12.
''' </summary>
Public Class EditorNumbers
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(3, 12)
        End Get
    End Property
End Class

''' <summary>
''' Numbers of values in each AdditionSubtraction exercise: 2 to 10.
''' </summary>
Public Class EditorValues
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(2, 10)
        End Get
    End Property
End Class

''' <summary>
''' Numbers of subtrahends in each AdditionSubtraction exercise: 1 to 9. GenerateNewData keeps
''' them below the number of values.
''' </summary>
Public Class EditorSubtrahends
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(1, 9)
        End Get
    End Property
End Class
#End Region

#Region "Decimal places and exponents"
''' <summary>
''' Decimal places of the numbers: 0 to 6.
''' </summary>
Public Class EditorDecimals
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(0, 6)
        End Get
    End Property
End Class

''' <summary>
''' Decimal places of the numbers: 0 to 6.
''' </summary>
Public Class EditorDecimalPlaces
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(0, 6)
        End Get
    End Property
End Class

''' <summary>
''' Decimal places of number-line values, which always have some: 1 to 6.
''' </summary>
Public Class EditorDecimalPlacesNoZero
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(1, 6)
        End Get
    End Property
End Class

''' <summary>
''' Exponents of the expressions: 0 to 9. Negative exponents have EditorExponents2.
''' </summary>
Public Class EditorExponents
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(0, 9)
        End Get
    End Property
End Class
#End Region

#Region "Denominators"
''' <summary>
''' Denominators of the fraction activities: 2 to 20.
''' </summary>
Public Class EditorDenominators
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(2, 20)
        End Get
    End Property
End Class

''' <summary>
''' Denominators of FractionRectangles, one cell per part in a single row: 2 to 12.
''' </summary>
Public Class EditorDenominatorsReduced
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(2, 12)
        End Get
    End Property
End Class

''' <summary>
''' Denominators of FractionGrids, whose ten-by-ten grid shows hundredths: the divisors of 100.
''' </summary>
Public Class EditorDenominatorsHundredths
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return New String() {"2", "4", "5", "10", "20", "25", "50", "100"}
        End Get
    End Property
End Class

''' <summary>
''' Denominators of the fractional part of PercentDecimals: 0 (a whole percent) and 2 to 12.
''' </summary>
Public Class EditorDenominatorsWith0
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Dim list As New List(Of String)(Range(2, 12))
            list.Insert(0, "0")
            Return list.ToArray()
        End Get
    End Property
End Class

''' <summary>
''' Denominators of the NumberLinesFractions points: 2 to 12.
''' </summary>
Public Class EditorFractions
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(2, 12)
        End Get
    End Property
End Class
#End Region

#Region "Other lists"
''' <summary>
''' Increments between the displayed points of NumberLinesIntegers.
''' </summary>
Public Class EditorCountBy
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return New String() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "20", "25", "50", "100", "200", "250", "500", "1000"}
        End Get
    End Property
End Class

''' <summary>
''' Percents of PercentBasic and PercentAdvanced: 1 and 5 to 100 by fives.
''' </summary>
Public Class EditorPercent
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Dim list As New List(Of String) From {"1"}
            For i As Integer = 5 To 100 Step 5
                list.Add(CStr(i))
            Next
            Return list.ToArray()
        End Get
    End Property
End Class

''' <summary>
''' Operands of QuickFacts: 0 to 12. Division turns a 0 divisor into 1.
''' </summary>
Public Class EditorQuickFacts
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return Range(0, 12)
        End Get
    End Property
End Class

''' <summary>
''' Length units of Circles and PerimeterArea, written as their abbreviations.
''' </summary>
Public Class EditorMeasurementUnits
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Return New String() {"mm", "cm", "m", "km", "in", "ft", "yd", "mi"}
        End Get
    End Property
End Class

''' <summary>
''' Variable letters of the algebra activities: a to z.
''' </summary>
Public Class EditorVariableLetters
    Inherits EditorList
    Protected Overrides ReadOnly Property Choices() As String()
        Get
            Dim list As New List(Of String)
            For c As Integer = AscW("a"c) To AscW("z"c)
                list.Add(ChrW(c))
            Next
            Return list.ToArray()
        End Get
    End Property
End Class
#End Region

End Namespace
