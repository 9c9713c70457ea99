Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace DocData
''' <summary>
''' An activity that builds one exercise from each value set: ValueSets(i) holds the data of the
''' exercise numbered i among the items. The activity draws the value sets (GenerateNewData) and
''' says how an exercise is made from one (CreateExercise) and formatted (RefreshExerciseFormat);
''' this base keeps both lists in step when the set is generated, opened, refreshed, shuffled,
''' saved, edited and cloned. The value sets are saved inside a ValueSets element.
''' </summary>
Public MustInherit Class ValueSetExerciseSet(Of TValueSet As {IWriteRead, New}, TExercise As Items.Exercise)
    Inherits ExerciseSet

#Region "Class Variables"
    Private _valueSets As New TCollection(Of TValueSet)
#End Region

#Region "Properties"
    Public ReadOnly Property ValueSets() As TCollection(Of TValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>Set by an activity whose exercises keep their order: Shuffle leaves them as they are.</summary>
    Protected Property KeepsOrder As Boolean

    ''' <summary>The namespace of the set's element and of its ValueSets element.</summary>
    Protected Property XmlNamespace As String = "http://www.zallalor.com"
#End Region

#Region "Hooks"
    ''' <summary>Makes the exercise that shows the value set.</summary>
    Protected MustOverride Function CreateExercise(ByVal valueSet As TValueSet) As TExercise

    ''' <summary>Gives the exercise the set's fonts and colours, before it is numbered and measured.</summary>
    Protected MustOverride Sub RefreshExerciseFormat(ByVal exercise As TExercise)

    ''' <summary>
    ''' Copies the set's options into its value sets before the exercises are built: when it is
    ''' generated or updated (drawAgain True, so options drawn for each value set are drawn anew)
    ''' and after it is opened (drawAgain False). Sets without such options leave it empty.
    ''' </summary>
    Protected Overridable Sub ApplyOptions(ByVal drawAgain As Boolean)
    End Sub

    ''' <summary>
    ''' Measures a formatted exercise and gives it the answer lines; a set whose exercises take
    ''' their lines only when fitted to the column measures them alone.
    ''' </summary>
    Protected Overridable Sub MeasureExercise(ByVal exercise As TExercise)
        exercise.CalculateDimensions()
        exercise.SetAnswerLineOptions(Appearance.AnswerLines)
    End Sub

    ''' <summary>Adds the items that stand before the exercises, such as a price list; none by default.</summary>
    Protected Overridable Sub AddLeadingItems()
    End Sub
#End Region

#Region "Property Grid"
    ''' <summary>
    ''' Appends a category with a Minimum and a Maximum row for the two named properties; each
    ''' row's comment ends with the given text ("the time in years. Valid values: 1 to 9").
    ''' </summary>
    Protected Sub AppendRange(ByVal propGrid As PropertyGrid, ByVal parent As PropertyEnumerator, ByVal category As String, ByVal minName As String, ByVal maxName As String, ByVal comment As String)
        Dim currentCategory As PropertyEnumerator = propGrid.AppendSubCategory(parent, 1, category)
        Dim currentProperty As PropertyEnumerator = propGrid.AppendProperty(currentCategory, 5, "Minimum", Me, minName, "")
        currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        currentProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        currentProperty.Property.Comment = "Sets the smallest value of " & comment
        currentProperty = propGrid.AppendProperty(currentCategory, 5, "Maximum", Me, maxName, "")
        currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        currentProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        currentProperty.Property.Comment = "Sets the largest value of " & comment
    End Sub

    ''' <summary>
    ''' Appends a category with a Range High and a Range Low row for the two named properties;
    ''' range names what they bound ("value range") and validValues what they take ("1 to 100").
    ''' </summary>
    Protected Sub AppendHighLow(ByVal propGrid As PropertyGrid, ByVal parent As PropertyEnumerator, ByVal category As String, ByVal highName As String, ByVal lowName As String, ByVal range As String, ByVal validValues As String)
        Dim currentCategory As PropertyEnumerator = propGrid.AppendSubCategory(parent, 1, category)
        Dim currentProperty As PropertyEnumerator = propGrid.AppendProperty(currentCategory, 1, "Range High", Me, highName, "")
        currentProperty.Property.Comment = "Sets the high end of the " & range & ". Valid values: " & validValues & "."
        currentProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        currentProperty = propGrid.AppendProperty(currentCategory, 1, "Range Low", Me, lowName, "")
        currentProperty.Property.Comment = "Sets the low end of the " & range & ". Valid values: " & validValues & "."
        currentProperty.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    End Sub
#End Region

#Region "Methods"
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        ApplyOptions(True)
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        ApplyOptions(True)
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ApplyOptions(False)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Sub CreateExercises()
        Items.Clear()
        AddLeadingItems()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As TExercise = CreateExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Called late-bound, so that an exercise whose CreateStructure shadows Item's (Single
    ''' Rectangular Coordinates) builds with its own.
    ''' </summary>
    Public Sub CreateStructure()
        For Each item As Object In Items
            item.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Formats and numbers every exercise, then measures each one.
    ''' </summary>
    Public Overridable Sub RefreshStructure()
        For Each exercise As TExercise In Items.OfType(Of TExercise)()
            RefreshExerciseFormat(exercise)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As TExercise In Items.OfType(Of TExercise)()
            MeasureExercise(exercise)
        Next
    End Sub

    Public Overrides Sub Shuffle()
        If KeepsOrder Then Exit Sub
        Dim scrambledIntegers As TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count)
        Dim scrambledValueSets As New TCollection(Of TValueSet)
        For i As Integer = 0 To ValueSets.Count - 1
            scrambledValueSets.Add(ValueSets(scrambledIntegers(i)))
        Next
        _valueSets = scrambledValueSets
        CreateExercises()
        CreateStructure()
    End Sub

    ''' <summary>
    ''' An exercise whose editor changed it brings its new solution into the answer bank.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Dim exercise As TExercise = TryCast(item, TExercise)
        If exercise IsNot Nothing AndAlso exercise.Edit() Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
            Return True
        End If
        Return False
    End Function
#End Region

#Region "Xml"
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, XmlNamespace)
        writer = WriteOptions(writer)
        writer = WriteValueSets(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>Writes the ValueSets element; a set with more data writes that first.</summary>
    Protected Overridable Function WriteValueSets(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer.WriteStartElement("ValueSets", XmlNamespace)
        For Each valueSet As TValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>The set's own properties come first, then the options every activity shares.</summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        Return MyBase.WriteOptions(WriteOwnOptions(writer))
    End Function

    ''' <summary>Writes the set's General properties; a set with groups of options adds them.</summary>
    Protected Overridable Function WriteOwnOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return XmlUtilities.WriteProperties(writer, Me, "General")
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadOptions(iterator)
        ReadValueSets(iterator)
    End Sub

    ''' <summary>
    ''' Every child element of ValueSets is one value set.
    ''' </summary>
    Protected Overridable Sub ReadValueSets(ByVal iterator As XPathNodeIterator)
        Dim valueSetsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", XmlNamespace, True)
        If Not valueSetsIterator.MoveNext() Then Exit Sub
        Dim childIterator As XPathNodeIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
        ValueSets.Clear()
        Do While childIterator.MoveNext()
            ' A value set may leave its iterator on an attribute, so it gets one of its own: on its
            ' element, then on the elements inside it.
            Dim valueSetIterator As XPathNodeIterator = childIterator.Current.SelectDescendants(XPathNodeType.Element, True)
            valueSetIterator.MoveNext()
            Dim valueSet As New TValueSet
            valueSet.ReadXml(valueSetIterator)
            ValueSets.Add(valueSet)
        Loop
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadOwnOptions(iterator)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>Reads what WriteOwnOptions wrote.</summary>
    Protected Overridable Sub ReadOwnOptions(ByVal iterator As XPathNodeIterator)
        XmlUtilities.ReadProperties(iterator, Me, "General")
    End Sub
#End Region

#Region "Clone"
    ''' <summary>The clone gets copies of the value sets.</summary>
    Public Overrides Function Clone() As Object
        Dim activity As ValueSetExerciseSet(Of TValueSet, TExercise) = CType(MemberwiseClone(), ValueSetExerciseSet(Of TValueSet, TExercise))
        activity._valueSets = CType(ValueSets.Clone(), TCollection(Of TValueSet))
        Return MyBase.Clone(activity)
    End Function
#End Region

End Class
End Namespace
