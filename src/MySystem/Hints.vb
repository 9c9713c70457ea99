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
            Me.ActivateRandomHints(Me.Items, count, hints)
        End Sub

        ''' <summary>
        ''' As GetRandomHints for a counting table, whose first cell is always shown: it is the
        ''' number the count starts from. The share of hints is drawn from the other cells.
        ''' </summary>
        Public Sub GetRandomCountingHints(ByVal count As Integer, ByVal hints As Enumerations.HintsEnumeration)
            Me.Items.Clear()
            For i As Integer = 0 To count - 1
                Me.Items.Add(New Hint)
            Next
            If count = 0 Then Exit Sub
            Me.Items(0).Active = True
            Me.ActivateRandomHints(Me.Items.GetRange(1, count - 1), count - 1, hints)
        End Sub

        ''' <summary>
        ''' Turns on count times the percentage (rounded) of the given hints, picked at random
        ''' without repeats from the program's shared random generator.
        ''' </summary>
        Private Sub ActivateRandomHints(ByVal candidates As List(Of Hint), ByVal count As Integer, ByVal hints As Enumerations.HintsEnumeration)
            Dim level As Integer = CInt(hints)
            If level < 0 OrElse level >= HintPercentages.Length Then level = 0
            Dim activeCount As Integer = CInt(Math.Round(count * HintPercentages(level) / 100.0))
            Dim inactive As New List(Of Hint)(candidates)
            For i As Integer = 1 To activeCount
                Dim pick As Integer = Utilities.GetNewRandom(inactive.Count)
                inactive(pick).Active = True
                inactive.RemoveAt(pick)
            Next
        End Sub

        ''' <summary>
        ''' Writes a hints element with one hint element per cell, "True" for a shown cell, in the
        ''' form Counting_Patterns writes its hints.
        ''' </summary>
        Public Function WriteDataToXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            writer.WriteStartElement("hints")
            For Each myHint As Hint In Me.Items
                writer.WriteElementString("hint", myHint.Active.ToString)
            Next
            writer.WriteEndElement()
            Return writer
        End Function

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
