Namespace MySystem

    ''' <summary>
    ''' One cell of a table: Active means its value is shown to the student as a hint.
    ''' </summary>
    Public Class Hint
        Implements ICloneable

        Public Property Active As Boolean

        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function
    End Class

    ''' <summary>
    ''' The hint flags of one table, one per cell, in the order the table reads them.
    ''' </summary>
    Public Class Hints
        Implements ICloneable

        ''' <summary>
        ''' The share of cells given as hints, in the member order of HintsEnumeration: None, 10%,
        ''' 20%, 25%, 33%, 50%, 100%.
        ''' </summary>
        Private Shared ReadOnly HintPercentages As Integer() = {0, 10, 20, 25, 33, 50, 100}

        Public ReadOnly Property Items As New List(Of Hint)

        ''' <summary>
        ''' Makes count hints and turns on a random choice of them: count times the percentage,
        ''' rounded. Example: 20 cells at 25% give 5 active hints.
        ''' </summary>
        Public Sub GetRandomHints(ByVal count As Integer, ByVal hints As Enumerations.HintsEnumeration)
            Me.Items.Clear()
            For i As Integer = 0 To count - 1
                Me.Items.Add(New Hint)
            Next
            Dim level As Integer = CInt(hints)
            If level < 0 OrElse level >= HintPercentages.Length Then level = 0
            Dim activeCount As Integer = CInt(Math.Round(count * HintPercentages(level) / 100.0))
            ' Picks cells without repeats: each pick is drawn from the cells still off.
            Dim inactive As New List(Of Hint)(Me.Items)
            For i As Integer = 1 To activeCount
                Dim pick As Integer = Utilities.GetNewRandom(inactive.Count)
                inactive(pick).Active = True
                inactive.RemoveAt(pick)
            Next
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim myClone As Hints = CType(Me.MemberwiseClone(), Hints)
            myClone._Items = New List(Of Hint)
            For Each myHint As Hint In Me.Items
                myClone._Items.Add(CType(myHint.Clone(), Hint))
            Next
            Return myClone
        End Function
    End Class

End Namespace
