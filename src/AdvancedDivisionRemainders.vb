''' <summary>
''' Builds and stores division-with-remainder exercises, where each exercise is a two-number group
''' holding the dividend at index 0 and the divisor at index 1. GenerateNewData creates the empty
''' groups and fills them with random values within the Dividend and Divisor ranges. SetRounding and
''' SetFormatting then derive each number's displayed value, and CreateExercises wraps each group in
''' an exercise that computes its own solution. The same General, Dividend and Divisor sections are
''' written by WriteElement and WriteOptions and read back by ReadElement and ReadOptions. EditItem
''' keeps the answer bank in step with edited exercises.
''' </summary>
Public Class AdvancedDivisionRemainders
    Inherits AdvancedOperations

    Public Property Dividend As New RemaindersDividendProperties

    Public Property Divisor As New RemaindersDivisorProperties

    ''' <summary>
    ''' Lists the dividend and divisor settings under the secondary property section, then appends
    ''' the shared final properties.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If
        Dim eqSetProperties As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
        eqSetProperties = GetSecondaryProperties(propGrid)
        'PROBLEM SET PROPERTIES
        Me.Dividend.GetProperties(propGrid, eqSetProperties, "Dividend")
        Me.Divisor.GetProperties(propGrid, eqSetProperties, "Divisor")
        Me.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "AdvancedDivisionRemainders"
        Name = "Advanced Division - Remainders"
        ' ElementName is assigned first because the active flag is looked up by that name.
        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.Resources.InstructionsDivision
        HasAnswerBank = True
    End Sub


    ''' <summary>
    ''' Creates NumberOfExercises groups of two empty numbers, then fills their values in place;
    ''' with zero exercises, no groups are created.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        NumberSet.Groups.Clear()
        Dim i As Integer
        For i = 0 To Me.NumberOfExercises - 1
            Dim numberGroup As New MyMath.NumberGroup
            Dim num As New MyMath.Number
            numberGroup.Numbers.Add(num)
            num = New MyMath.Number
            numberGroup.Numbers.Add(num)
            NumberSet.Groups.Add(numberGroup)
        Next
        GenerateNumberPairs()
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub

    Private Sub GenerateNumberPairs()
        ' Both ranges and distributions are read once before the loop, so every exercise draws
        ' from the same settings.
        Dim minVal1 As Long = Me.Dividend.RangeLow
        Dim minVal2 As Long = Me.Divisor.RangeLow
        Dim maxval1 As Long = Me.Dividend.RangeHigh
        Dim maxval2 As Long = Me.Divisor.RangeHigh
        Dim dist1 As Enumerations.DistributionEnumeration = Me.Dividend.Distribution
        Dim dist2 As Enumerations.DistributionEnumeration = Me.Divisor.Distribution
        ' The count is reset here, so it reflects only the duplicates from this generation run.
        Me.DuplicateCount = 0
        minVal1 = MyMath.NumberSet.CheckMinValue(minVal1, maxval1)
        minVal2 = MyMath.NumberSet.CheckMinValue(minVal2, maxval2)
        Dim numGroup As MyMath.NumberGroup
        Dim num1, num2 As MyMath.Number
        Dim dupCount, i As Integer
        Dim digitRanges1 As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(minVal1, maxval1)
        Dim digitRanges2 As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(minVal2, maxval2)
        For Each numGroup In NumberSet.Groups
            num1 = numGroup.Numbers(0)
            num2 = numGroup.Numbers(1)
            dupCount = 0
            ' Redraws both numbers until the pair is not a duplicate of an earlier group or the
            ' retries run out. Draws happen for dupCount 0 through 1000, so at most 1001 attempts
            ' are made. On the last failing attempt DuplicateCount is raised by one, and the
            ' duplicate pair is kept.
            Do
                num1.GeneratedValue = MyMath.Utilities.GetRandomLong(minVal1, maxval1, dist1, digitRanges1)
                num2.GeneratedValue = MyMath.Utilities.GetRandomLong(minVal2, maxval2, dist2, digitRanges2)
                ' A drawn 0 becomes 1 for both numbers, so the divisor is never zero. For example,
                ' with a range of 0 to 9, a drawn 0 yields 1, which makes 1 turn up more often.
                If num1.GeneratedValue = 0 Then num1.GeneratedValue = 1
                If num2.GeneratedValue = 0 Then num2.GeneratedValue = 1
                ' i is the position of the current group and advances once per group, so the
                ' duplicate check knows which groups came before it.
                If Not Me.NumberSet.CheckForDuplicates(i, numGroup) Then Exit Do
                If dupCount = 1000 Then
                    Me.DuplicateCount += 1
                End If
                dupCount += 1
                If dupCount > 1000 Then Exit Do
            Loop
            i += 1
        Next
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub


    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        Dim i As Integer
        ' ExerciseIndex records each exercise's position among the groups; EditItem later uses it
        ' to address the matching answer bank entry.
        For i = 0 To NumberSet.Groups.Count - 1
            Dim item As New AdvancedDivisionRemaindersExercise(NumberSet.Groups(i))
            item.CalculateSolution()
            item.ExerciseIndex = i
            Me.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' No decimal places are set, as the generated values are whole numbers.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()

    End Sub

    ''' <summary>
    ''' ModifiedValue is always rebuilt from GeneratedValue, so calling this again after changing a
    ''' Round flag gives a fresh result instead of rounding an already rounded value.
    ''' </summary>
    Public Overrides Sub SetRounding()
        Dim numberGroup As MyMath.NumberGroup
        For Each numberGroup In Me.NumberSet.Groups
            If Dividend.Round Then
                numberGroup.Numbers(0).ModifiedValue = MyMath.Utilities.RoundToHighestValue(numberGroup.Numbers(0).GeneratedValue)
                numberGroup.Numbers(0).Rounded = True
            Else
                numberGroup.Numbers(0).ModifiedValue = numberGroup.Numbers(0).GeneratedValue
                numberGroup.Numbers(0).Rounded = False
            End If
            If Divisor.Round Then
                numberGroup.Numbers(1).ModifiedValue = MyMath.Utilities.RoundToHighestValue(numberGroup.Numbers(1).GeneratedValue)
                numberGroup.Numbers(1).Rounded = True
            Else
                numberGroup.Numbers(1).ModifiedValue = numberGroup.Numbers(1).GeneratedValue
                numberGroup.Numbers(1).Rounded = False
            End If
        Next
    End Sub


    ''' <summary>
    ''' Both numbers are formatted as padded decimals and never as currency.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        Dim numberGroup As MyMath.NumberGroup
        For Each numberGroup In Me.NumberSet.Groups
            numberGroup.Numbers(0).DecimalPadding = True
            numberGroup.Numbers(0).Currency = False
            numberGroup.Numbers(0).SetDecimalFormatting()
            numberGroup.Numbers(1).DecimalPadding = True
            numberGroup.Numbers(1).Currency = False
            numberGroup.Numbers(1).SetDecimalFormatting()
        Next
    End Sub


    Public Overrides Function WriteElement(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        ' The settings sections are written in the order General, Dividend, Divisor and then the
        ' base data, followed by one Exercises element with a child per exercise. The two closing
        ' calls end the Exercises element and then the activity element.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        Dim item As AdvancedDivisionRemaindersExercise
        For Each item In Me.Items
            writer = item.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Writes only the settings, in the same section order as WriteElement, with no exercise data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
            XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")
            MyBase.ReadElement(iterator)
            ' Each child element of Exercises is one group, and each of its child elements is one
            ' number. The number's first attribute is parsed as GeneratedValue and its second as
            ' DecimalPlaces, so the attribute order matters. A value that is not an integer in
            ' invariant-culture form makes Parse throw.
            Dim descendantIterator As Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            descendantIterator.MoveNext()
            descendantIterator = descendantIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If descendantIterator.Count > 0 Then
                Do While descendantIterator.MoveNext
                    Dim group As New MyMath.NumberGroup
                    Dim attributeIterator As Xml.XPath.XPathNodeIterator = descendantIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    Dim num As MyMath.Number
                    Do While attributeIterator.MoveNext
                        num = New MyMath.Number
                        attributeIterator.Current.MoveToFirstAttribute()
                        num.GeneratedValue = Long.Parse(attributeIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)
                        attributeIterator.Current.MoveToNextAttribute()
                        num.DecimalPlaces = Integer.Parse(attributeIterator.Current.Value, Globalization.CultureInfo.InvariantCulture)
                        group.Numbers.Add(num)
                        ' Moves the navigator from the attribute back to its element before the
                        ' iterator advances to the next sibling.
                        attributeIterator.Current.MoveToParent()
                    Loop
                    Me.NumberSet.Groups.Add(group)
                Loop
            End If
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
            XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")
            MyBase.ReadOptions(iterator)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for an exercise of this activity whose edit dialog confirms. In that case
    ''' the answer bank entry at the exercise's index is replaced with its newly formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As AdvancedDivisionRemaindersExercise = TryCast(item, AdvancedDivisionRemaindersExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares reference members with the original. NumberSet, Dividend and
        ' Divisor are therefore replaced with their own clones, so editing the copy's numbers or
        ' ranges leaves the original unchanged.
        Dim clonedActivity As AdvancedDivisionRemainders = Me.MemberwiseClone
        clonedActivity = Me.Clone(clonedActivity)
        clonedActivity.NumberSet = Me.NumberSet.Clone
        clonedActivity.Dividend = Me.Dividend.Clone
        clonedActivity.Divisor = Me.Divisor.Clone
        Return clonedActivity
    End Function

End Class
