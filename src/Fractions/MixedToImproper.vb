Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Fractions
''' <summary>
''' Worksheet of conversions between mixed numbers and improper fractions. ValueSets(i) backs
''' Items(i).
''' </summary>
Public Class MixedToImproper
    Inherits DocData.ExerciseSet

#Region " Class Variables "

    Private _valueSets As New TCollection(Of MixedToImproperValueSet)

#End Region

#Region " Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of MixedToImproperValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' True gives mixed numbers to write as improper fractions; False the other way round.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property MixedToImproper As Boolean = True

    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property AnswersInLowestTerms As Boolean

    <Browsable(True), TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDenominators), GetType(UITypeEditor))>
    Public Property Denominators As String = "2|3|4|5|6|8"

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RangeHigh As Integer = 9

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RangeLow As Integer = 1

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim current As PropertyEnumerator
        Dim child As PropertyEnumerator

        current = propGrid.AppendProperty(parent, 2, "Mixed to Improper", Me, "MixedToImproper", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        current.Property.Value.Look = New PropertyCheckboxLook()
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Determines whether mixed numbers are written as improper fractions, or improper fractions as mixed numbers."

        current = propGrid.AppendProperty(parent, 2, "Answers in Lowest Terms", Me, "AnswersInLowestTerms", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        current.Property.Value.Look = New PropertyCheckboxLook()
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Determines whether answers are shown in lowest terms."

        current = propGrid.AppendProperty(parent, 1, "Denominators", Me, "Denominators", "")
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        current.Property.Comment = "Sets the possible denominator values."

        current = propGrid.AppendSubCategory(parent, 1, "Cardinal Numbers")
        child = propGrid.AppendProperty(current, 1, "Range High", Me, "RangeHigh", "")
        child.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        child = propGrid.AppendProperty(current, 1, "Range Low", Me, "RangeLow", "")
        child.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "Fractions.MixedToImproper"
        Name = "Mixed Numbers and Improper Fractions"
        Instructions.Text = "Write each mixed number as an improper fraction."
        HasAnswerBank = True
    End Sub

#End Region

#Region " Methods "

    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Each mixed number takes a denominator from Denominators, a numerator below it and a whole
    ''' part from the cardinal range.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim denominatorRandom As Integer() = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)
        Dim low As Integer = MyMath.Utilities.CheckMinValue(RangeLow, RangeHigh)

        ValueSets.Clear()
        DuplicateCount = 0
        For j As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As New MixedToImproperValueSet
            valueSet.MixedToImproper = MixedToImproper
            For i As Integer = 0 To 1000
                Dim denominator As Integer = Math.Max(2, denominatorRandom(MyMath.Utilities.GetRandomCounter200()))
                valueSet.MixedNumber = New Fraction(MyRandom.Next(1, denominator), denominator, MyRandom.Next(low, RangeHigh + 1))
                If Not IsDuplicate(valueSet.MixedNumber) Then Exit For
                If i = 1000 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Function IsDuplicate(ByVal mixedNumber As Fraction) As Boolean
        For Each valueSet As MixedToImproperValueSet In ValueSets
            If valueSet.MixedNumber.CardinalNumber = mixedNumber.CardinalNumber AndAlso valueSet.MixedNumber.Numerator = mixedNumber.Numerator AndAlso valueSet.MixedNumber.Denominator = mixedNumber.Denominator Then Return True
        Next
        Return False
    End Function

    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New MixedToImproperExercise(ValueSets(i), AnswersInLowestTerms)
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        Dim itemFont As Font = Appearance.MyFont
        ' The small font is 70% of the item font, as in the other fraction activities. The labels
        ' keep it for drawing, so it is not disposed here.
        Dim smallFont As New Font(itemFont.FontFamily, CSng(itemFont.Size * 0.7), itemFont.Style)
        For Each exercise As MixedToImproperExercise In Items
            exercise.RefreshStructureFormat(itemFont, smallFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        Dim width As Integer
        For Each exercise As Exercise In Items
            width = Math.Max(width, exercise.AcquireAnswerLabelWidth())
        Next
        For Each exercise As Exercise In Items
            exercise.AnswerLineWidth = width
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
        For Each exercise As MixedToImproperExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

#End Region

#Region " Xml "

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For i As Integer = 0 To ValueSets.Count - 1
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("mixedToImproper", ValueSets(i).MixedToImproper.ToString())
            ' An edit changes the exercise's own mixed number, so that is the one written.
            writer = CType(Items(i), MixedToImproperExercise).MixedNumber.WriteXml(writer)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement() 'ValueSets
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPathNodeType.Element)
        Do While iter.MoveNext
            Dim valueSet As New MixedToImproperValueSet
            valueSet.MixedToImproper = CBool(iter.Current.GetAttribute("mixedToImproper", String.Empty))
            valueSet.MixedNumber = New Fraction
            valueSet.MixedNumber.ReadXml(iter.Clone())
            ValueSets.Add(valueSet)
        Loop
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As MixedToImproperExercise = TryCast(item, MixedToImproperExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        Dim cln As MixedToImproper = CType(MemberwiseClone(), MixedToImproper)
        cln._valueSets = New TCollection(Of MixedToImproperValueSet)
        For Each valueSet As MixedToImproperValueSet In ValueSets
            cln._valueSets.Add(New MixedToImproperValueSet With {.MixedNumber = CType(valueSet.MixedNumber.Clone(), Fraction), .MixedToImproper = valueSet.MixedToImproper})
        Next
        cln = CType(MyBase.Clone(cln), MixedToImproper)
        Return cln
    End Function

#End Region

End Class
End Namespace
