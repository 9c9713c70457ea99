Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of Subtraction table drills: the top row holds the minuends, the first column the
''' subtrahends, and the student fills in each cell. Rows and Columns count the numbers on each side.
''' </summary>
Public Class TableDrillSubtraction
    Inherits TableActivity

#Region " Properties "

    Public Property Minuend As New TableDrillSubtractionMinuend

    Public Property Subtrahend As New TableDrillSubtractionSubtrahend

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "TableDrillSubtraction"
        Name = "Table Drills Subtraction"
        Instructions.Text = "Subtract the numbers."
        HasAnswerBank = False
        Appearance.HasAnswerLines = False
        NumberOfExercises = 2
    End Sub

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim category As PropertyEnumerator = GetSecondaryProperties(propGrid)
        Me.Minuend.GetProperties(propGrid, category, "Minuend")
        Me.Subtrahend.GetProperties(propGrid, category, "Subtrahend")
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' One values table per exercise: its header numbers drawn from the two ranges in the chosen
    ''' orders, its cells worked out by the exercise.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Me.MyValuesTables.Clear()
        For i As Integer = 0 To Me.NumberOfExercises - 1
            Dim table As New MyMath.ValuesTable
            table.Columns = Me.Columns + 1
            table.Rows = Me.Rows + 1
            Dim top() As Integer = GetHeaderValues(Me.Minuend.RangeLow, Me.Minuend.RangeHigh, Me.Minuend.Order, Me.Columns)
            Dim side() As Integer = GetHeaderValues(Me.Subtrahend.RangeLow, Me.Subtrahend.RangeHigh, Me.Subtrahend.Order, Me.Rows)
            For column As Integer = 1 To Me.Columns
                table.Cells(column).Value = top(column - 1)
            Next
            For row As Integer = 1 To Me.Rows
                table.Cells(row * table.Columns).Value = side(row - 1)
            Next
            Me.MyValuesTables.Add(table)
        Next
    End Sub

    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To Me.MyValuesTables.Count - 1
            Dim exercise As New TableDrillSubtractionExercise(Me.MyValuesTables(i))
            exercise.ExerciseIndex = i
            exercise.CalculateSolution()
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As TableDrillSubtractionExercise = TryCast(item, TableDrillSubtractionExercise)
            If exercise IsNot Nothing Then Return exercise.Edit()
        End If
        Return False
    End Function

#End Region

#Region " Xml "

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = XmlUtilities.WriteProperties(writer, Me.Minuend, "Minuend")
        writer = XmlUtilities.WriteProperties(writer, Me.Subtrahend, "Subtrahend")
        writer = MyBase.WriteElement(writer)
        writer = WriteExercises(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = XmlUtilities.WriteProperties(writer, Me.Minuend, "Minuend")
        writer = XmlUtilities.WriteProperties(writer, Me.Subtrahend, "Subtrahend")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        XmlUtilities.ReadProperties(iterator, Me.Minuend, "Minuend")
        XmlUtilities.ReadProperties(iterator, Me.Subtrahend, "Subtrahend")
        MyBase.ReadElement(iterator)
        ReadExercises(iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        XmlUtilities.ReadProperties(iterator, Me.Minuend, "Minuend")
        XmlUtilities.ReadProperties(iterator, Me.Subtrahend, "Subtrahend")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        Dim cln As TableDrillSubtraction = CType(Me.MemberwiseClone(), TableDrillSubtraction)
        cln.Minuend = CType(Me.Minuend.Clone(), TableDrillSubtractionMinuend)
        cln.Subtrahend = CType(Me.Subtrahend.Clone(), TableDrillSubtractionSubtrahend)
        Return MyBase.Clone(cln)
    End Function

#End Region

End Class
