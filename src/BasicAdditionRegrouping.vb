Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations

''' <summary>
''' Addition exercise set whose columns regroup (carry) or not as chosen per column: each group
''' holds the two addends, drawn from their ranges and then set digit by digit.
''' </summary>
Public Class BasicAdditionRegrouping
    Inherits BasicOperations

#Region "Properties"

    Public Property Addend1 As New BasicAdditionRegroupingAddend1

    Public Property Addend2 As New BasicAdditionRegroupingAddend2

    ''' <summary>
    ''' Holds one setting for each column: ones, tens, hundreds and thousands. SetRegrouping reads
    ''' them.
    ''' </summary>
    Public Property Regrouping As New BasicAdditionRegroupingProperties

#End Region

#Region "Construction"

    Public Sub New()
        Me.ElementName = "BasicAdditionRegrouping"
        Me.Name = "Basic Addition with Regrouping"
        Me.Instructions.Text = My.Resources.InstructionsAddition
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' The grid categories come in a fixed order: the secondary ones, Addend 1, Addend 2,
    ''' Regrouping, then the final ones.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim propEnumCategory As PropertyEnumerator = GetSecondaryProperties(propGrid)
        Me.Addend1.GetProperties(propGrid, propEnumCategory, "Addend 1")
        Me.Addend2.GetProperties(propGrid, propEnumCategory, "Addend 2")
        Me.Regrouping.GetProperties(propGrid, propEnumCategory, "Regrouping")
        GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' One group per exercise: index 0 the first addend, index 1 the second. A pair already in the
    ''' set is drawn again, up to 1,000 times; then it is kept and counted.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' SetRegrouping is passed as a delegate that takes the two drawn values and returns the
        ' adjusted pair.
        Me.DuplicateCount = Me.NumberSet.GenerateNumberPairs(Me.NumberOfExercises, Me.Addend1.RangeLow, Me.Addend1.RangeHigh, Me.Addend1.Distribution, Me.Addend2.RangeLow, Me.Addend2.RangeHigh, Me.Addend2.Distribution, AddressOf SetRegrouping)
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Sets the digits of the two addends, ones column first, so that each column both addends
    ''' reach regroups (Yes: its digits and the carry make 10 or more) or does not (No); Random
    ''' leaves the drawn digits. This may take the addends outside their ranges. Example: ones set
    ''' to Yes turns 21 + 13 into 21 + 19 or the like.
    ''' </summary>
    Public Function SetRegrouping(ByVal value1 As Long, ByVal value2 As Long) As Long()
        ' The array index is the column, counted from the ones.
        Dim settings() As RegroupingEnumeration = {Regrouping.Regrouping1, Regrouping.Regrouping10, Regrouping.Regrouping100, Regrouping.Regrouping1000}
        ' Only columns that both addends have are set, and at most four. For example, 347 + 28
        ' adjusts two columns.
        Dim columns As Integer = Math.Min(Math.Min(value1.ToString().Length, value2.ToString().Length), settings.Length)
        Dim carry As Integer
        Dim place As Long = 1
        For column As Integer = 0 To columns - 1
            ' To read a digit, divide by the place value and take the remainder: 347 with place 10
            ' gives 34 Mod 10 = 4.
            Dim digit1 As Integer = CInt((value1 \ place) Mod 10)
            Dim digit2 As Integer = CInt((value2 \ place) Mod 10)
            ' A leading digit stays at least 1, so the addend keeps its length.
            Dim least2 As Integer = If(column = value2.ToString().Length - 1 AndAlso column > 0, 1, 0)
            Select Case settings(column)
                Case RegroupingEnumeration.Yes
                    ' With Yes, the column cannot reach 10 even with a 9 when digit1 + carry is 0.
                    ' In that case digit1 is redrawn from 1 to 9.
                    If digit1 + 9 + carry < 10 Then digit1 = MyRandom.Next(1, 10)
                    ' Random.Next excludes its upper bound, so digit2 runs from the larger of
                    ' least2 and 10 - digit1 - carry up to 9. With digit1 6 and carry 1 this is 3
                    ' to 9.
                    digit2 = MyRandom.Next(Math.Max(least2, 10 - digit1 - carry), 10)
                Case RegroupingEnumeration.No
                    ' With No, digit2 needs room of at least least2 under 9 - digit1 - carry. If
                    ' there is less, digit1 is redrawn from 0 to 9 - carry - least2. For example,
                    ' digit1 9, carry 1 and least2 1 leave room -1, so digit1 becomes 0 to 7.
                    If 9 - digit1 - carry < least2 Then digit1 = MyRandom.Next(0, 9 - carry - least2 + 1)
                    ' digit2 runs from least2 to 9 - digit1 - carry, so the column sums to at most
                    ' 9. With digit1 4 and carry 1 the choice is 0 to 4.
                    digit2 = MyRandom.Next(least2, 9 - digit1 - carry + 1)
            End Select
            ' The new digit replaces the old one in place: 347 with place 10 and new digit 2
            ' becomes 347 + (2 - 4) * 10 = 327.
            value1 += (digit1 - (value1 \ place) Mod 10) * place
            value2 += (digit2 - (value2 \ place) Mod 10) * place
            ' The carry is worked out from the digits actually kept, so a Random column also
            ' passes its carry on to the next column.
            carry = If(digit1 + digit2 + carry >= 10, 1, 0)
            place *= 10
        Next
        Return New Long() {value1, value2}
    End Function

    ''' <summary>
    ''' Builds one exercise per group, keeping the group's index and working out the solution before
    ''' the exercise is added.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        For index As Integer = 0 To Me.NumberSet.Groups.Count - 1
            Dim myExercise As New BasicAdditionRegroupingExercise(Me.NumberSet.Groups(index))
            myExercise.CalculateSolution()
            myExercise.ExerciseIndex = index
            Me.Items.Add(myExercise)
        Next
    End Sub

    Public Overrides Function EditItem(ByVal item As MathResourceStudio6.Items.Item) As Boolean
        Dim myExercise As BasicAdditionRegroupingExercise = TryCast(item, BasicAdditionRegroupingExercise)
        ' Refuses items of another class and items that are not exercises.
        If myExercise Is Nothing OrElse item.ItemType <> Enumerations.ItemTypeEnumeration.Exercise Then Return False
        If Not myExercise.Edit() Then Return False
        ' Puts the edited sum into the answer bank at the exercise's index so that the bank
        ' matches the edited numbers.
        Me.AnswerBank.ChangeAnswerBank(myExercise.ExerciseIndex, myExercise.NumberGroup.Solution.FormattedValue)
        Return True
    End Function

#End Region

#Region "XML"

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        ' The element opened here is closed only after the exercises and hidden values have been
        ' written.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, Me.Regrouping, "Regrouping")
        ' The base content comes between the property sections and the exercises.
        writer = MyBase.WriteElement(writer)

        writer = WriteExercisesAndHiddenValues(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, Me.Regrouping, "Regrouping")
        Return MyBase.WriteOptions(writer)
    End Function

    ''' <summary>
    ''' If iterator is Nothing, it returns without reading anything; otherwise it reads the options
    ''' and then the exercises.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadOptions(iterator)
        ReadExercisesAndHiddenValues(iterator)
    End Sub

    ''' <summary>
    ''' The sections are read in the order WriteOptions writes them.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1")
        XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2")
        XmlUtilities.ReadProperties(iterator, Me.Regrouping, "Regrouping")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region "ICloneable"

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares references, so NumberSet and the three settings objects are
        ' replaced with copies to keep edits to the clone separate from the original.
        Dim myAddition As BasicAdditionRegrouping = DirectCast(Me.MemberwiseClone(), BasicAdditionRegrouping)
        myAddition.NumberSet = DirectCast(Me.NumberSet.Clone(), MyMath.NumberSet)
        myAddition.Addend1 = DirectCast(Me.Addend1.Clone(), BasicAdditionRegroupingAddend1)
        myAddition.Addend2 = DirectCast(Me.Addend2.Clone(), BasicAdditionRegroupingAddend2)
        myAddition.Regrouping = DirectCast(Me.Regrouping.Clone(), BasicAdditionRegroupingProperties)
        ' The partial copy is passed to the Clone overload that takes an object, and its result is
        ' returned.
        Return DirectCast(Clone(myAddition), BasicAdditionRegrouping)
    End Function

#End Region

End Class
