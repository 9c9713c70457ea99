Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Multiplication exercise set: each group holds the multiplicand and the multiplier, drawn from
''' their ranges; the answer is their product.
''' </summary>
Partial Public Class BasicMultiplication

#Region "Construction"

    Public Sub New()
        Me.ElementName = "BasicMultiplication"
        Me.Name = "Basic Multiplication"
        Me.Instructions.Text = My.Resources.InstructionsMultiplication
    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propEnumCategory As PropertyEnumerator = GetSecondaryProperties(propGrid)
        Me.Multiplicand.GetProperties(propGrid, propEnumCategory, "Multiplicand")
        Me.Multiplier.GetProperties(propGrid, propEnumCategory, "Multiplier")
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' One group per exercise: index 0 the multiplicand, index 1 the multiplier. A pair already
    ''' in the set is drawn again, up to 1,000 times; then it is kept and counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Me.DuplicateCount = Me.NumberSet.GenerateNumberPairs(Me.NumberOfExercises, Me.Multiplicand.RangeLow, Me.Multiplicand.RangeHigh, Me.Multiplicand.Distribution, Me.Multiplier.RangeLow, Me.Multiplier.RangeHigh, Me.Multiplier.Distribution)
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        For index As Integer = 0 To Me.NumberSet.Groups.Count - 1
            Dim myExercise As New BasicMultiplicationExercise(Me.NumberSet.Groups(index))
            myExercise.CalculateSolution()
            myExercise.ExerciseIndex = index
            Me.Items.Add(myExercise)
        Next
    End Sub

    ''' <summary>
    ''' After a successful edit the answer-bank entry at the exercise's index takes the new product.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As MathResourceStudio6.Items.Item) As Boolean
        Dim myExercise As BasicMultiplicationExercise = TryCast(item, BasicMultiplicationExercise)
        If myExercise Is Nothing OrElse item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False
        If Not myExercise.Edit() Then Return False
        Me.AnswerBank.ChangeAnswerBank(myExercise.ExerciseIndex, myExercise.NumberGroup.Solution.FormattedValue)
        Return True
    End Function

#End Region

#Region "XML"

    ''' <summary>
    ''' The General, Multiplicand and Multiplier sections, the base content, then Exercises (one
    ''' element per group, one child per number: value, then decimal places) and HiddenValues.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Me.Multiplier, "Multiplier")
        writer = MyBase.WriteElement(writer)

        writer = WriteExercisesAndHiddenValues(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Multiplicand, "Multiplicand")
        XmlUtilities.WriteProperties(writer, Me.Multiplier, "Multiplier")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Multiplicand, "Multiplicand", "MultiplicandProperties")
        XmlUtilities.ReadProperties(iterator, Me.Multiplier, "Multiplier", "MultiplierProperties")
        MyBase.ReadElement(iterator)

        ReadExercisesAndHiddenValues(iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Multiplicand, "Multiplicand", "MultiplicandProperties")
        XmlUtilities.ReadProperties(iterator, Me.Multiplier, "Multiplier", "MultiplierProperties")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region "ICloneable"

    ''' <summary>NumberSet, Multiplicand and Multiplier get their own copies.</summary>
    Public Overrides Function Clone() As Object
        Dim myMultiplication As BasicMultiplication = DirectCast(Me.MemberwiseClone(), BasicMultiplication)
        myMultiplication.NumberSet = DirectCast(Me.NumberSet.Clone(), MyMath.NumberSet)
        myMultiplication.Multiplicand = DirectCast(Me.Multiplicand.Clone(), BasicMultiplicationMultiplicand)
        myMultiplication.Multiplier = DirectCast(Me.Multiplier.Clone(), BasicMultiplicationMultiplier)
        Return DirectCast(Clone(myMultiplication), BasicMultiplication)
    End Function

#End Region

End Class
