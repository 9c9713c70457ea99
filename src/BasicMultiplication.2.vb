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
        Me.NumberSet.Groups.Clear()
        Me.DuplicateCount = 0

        Dim multiplicandLow As Integer = MyMath.NumberSet.CheckMinValue(Me.Multiplicand.RangeLow, Me.Multiplicand.RangeHigh)
        Dim multiplierLow As Integer = MyMath.NumberSet.CheckMinValue(Me.Multiplier.RangeLow, Me.Multiplier.RangeHigh)
        Dim multiplicandRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(multiplicandLow, Me.Multiplicand.RangeHigh)
        Dim multiplierRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(multiplierLow, Me.Multiplier.RangeHigh)

        For groupIndex As Integer = 0 To Me.NumberOfExercises - 1
            Dim myGroup As New MyMath.NumberGroup
            Dim multiplicandNumber As New MyMath.Number
            Dim multiplierNumber As New MyMath.Number
            myGroup.Numbers.Add(multiplicandNumber)
            myGroup.Numbers.Add(multiplierNumber)
            Me.NumberSet.Groups.Add(myGroup)

            For attempts As Integer = 0 To 1000
                multiplicandNumber.GeneratedValue = MyMath.Utilities.GetRandomLong(multiplicandLow, Me.Multiplicand.RangeHigh, Me.Multiplicand.Distribution, multiplicandRanges)
                multiplierNumber.GeneratedValue = MyMath.Utilities.GetRandomLong(multiplierLow, Me.Multiplier.RangeHigh, Me.Multiplier.Distribution, multiplierRanges)
                If Me.NumberSet.CheckForDuplicates(groupIndex, myGroup) = False Then Exit For
                If attempts = 1000 Then Me.DuplicateCount += 1
            Next
        Next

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

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each myExercise As BasicMultiplicationExercise In Me.Items
            writer = myExercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        For Each myValue As Integer In Me.HiddenValues
            writer.WriteElementString("value", CStr(myValue))
        Next
        writer.WriteEndElement()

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

        Dim exerciseIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exerciseIterator.MoveNext()
        exerciseIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
        While exerciseIterator.MoveNext()
            Dim myGroup As New MyMath.NumberGroup
            Dim numberIterator As XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPathNodeType.Element)
            While numberIterator.MoveNext()
                Dim myNumber As New MyMath.Number
                numberIterator.Current.MoveToFirstAttribute()
                myNumber.GeneratedValue = Long.Parse(numberIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)
                numberIterator.Current.MoveToNextAttribute()
                myNumber.DecimalPlaces = Integer.Parse(numberIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)
                myGroup.Numbers.Add(myNumber)
                numberIterator.Current.MoveToParent()
            End While
            Me.NumberSet.Groups.Add(myGroup)
        End While

        Dim hiddenIterator As XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        If hiddenIterator.MoveNext() Then
            hiddenIterator = hiddenIterator.Current.SelectChildren(XPathNodeType.Element)
            While hiddenIterator.MoveNext()
                Me.HiddenValues.Add(MyMath.Utilities.IntegerStringToInvariantInteger(hiddenIterator.Current.Value))
            End While
        End If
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
