' Builds an exercise set of thermometer readings: random Fahrenheit and Celsius temperatures are
' drawn into ValueSets, and one ReadingThermometersExercise is created from each value set, in the
' same order. The usual order of calls is GenerateNewData, then CreateExercises, then
' CreateStructure, with RefreshStructure applying fonts, colours and ThermometerHeight to the
' built exercises. ValueSets is the state everything else is rebuilt from: Shuffle reorders it,
' UpdateValueSets changes only the scale fields of its entries, and XML writing and reading store
' it. After ReadElement, SetupAfterOpen rebuilds Items from the loaded value sets. GetProperties
' exposes the settings in a property grid.
Option Explicit On
Option Strict On
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Xml.XPath

Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Utilities
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel


Namespace Measurement

  Public Class ReadingThermometers
    Inherits ExerciseSet

#Region "Private Declarations"
    ''' <summary>
    ''' Source data for the exercises; Items is cleared and rebuilt from this collection by index,
    ''' so the exercise at position n always shows value set n. The property is ReadOnly, so callers
    ''' change the contents in place rather than replacing the collection.
    ''' </summary>
    Private _valueSets As TCollection(Of ReadingThermometersValueSet) = New TCollection(Of ReadingThermometersValueSet)

    ''' <summary>
    ''' Range ends are inclusive. For example, low -40 and high 120 give draws from
    ''' MyRandom.Next(-40, 121), so both -40 and 120 can appear.
    ''' </summary>
    Private _fahrenheitRangeHigh As Integer = 120
    Private _fahrenheitRangeLow As Integer = -40
    Private _celsiusRangeHigh As Integer = 50
    Private _celsiusRangeLow As Integer = -40
    ''' <summary>
    ''' Used only when RefreshStructure passes it to each exercise's RefreshStructureFormat;
    ''' changing it does not regenerate data.
    ''' </summary>
    Private _thermometerHeight As Integer = 500
    ''' <summary>
    ''' Copied onto each value set as an Integer through CInt in GenerateNewData.
    ''' </summary>
    Private _activity As ReadingThermometersActivityEnumeration = ReadingThermometersActivityEnumeration.ReadIdentify
    Private _scale As ReadingThermometersScaleEnumeration = ReadingThermometersScaleEnumeration.Fahrenheit
    ''' <summary>
    ''' Copied onto value sets as ScaleForTask both when data is generated and in UpdateValueSets,
    ''' so toggling it keeps the existing temperatures.
    ''' </summary>
    Private _taskAppropriateScale As Boolean = False

#End Region

#Region "Public Properties"
    Public ReadOnly Property ValueSets() As TCollection(Of ReadingThermometersValueSet)
      Get
        Return _valueSets
      End Get
    End Property

    ''' <summary>
    ''' These validator bounds repeat the literal -40 and 120 used to build the range hint text in
    ''' GetProperties; both places must change together.
    ''' </summary>
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -40, 120)> _
    Public Property FahrenheitRangeHigh() As Integer
      Get
        Return _fahrenheitRangeHigh
      End Get
      Set(ByVal Value As Integer)
        _fahrenheitRangeHigh = Value
      End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -40, 120)> _
    Public Property FahrenheitRangeLow() As Integer
      Get
        Return _fahrenheitRangeLow
      End Get
      Set(ByVal Value As Integer)
        _fahrenheitRangeLow = Value
      End Set
    End Property

    ''' <summary>
    ''' Bounds -40 to 50 are repeated in the Celsius hint text in GetProperties.
    ''' </summary>
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -40, 50)> _
    Public Property CelsiusRangeHigh() As Integer
      Get
        Return _celsiusRangeHigh
      End Get
      Set(ByVal Value As Integer)
        _celsiusRangeHigh = Value
      End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -40, 50)> _
    Public Property CelsiusRangeLow() As Integer
      Get
        Return _celsiusRangeLow
      End Get
      Set(ByVal Value As Integer)
        _celsiusRangeLow = Value
      End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 300, 800)> _
    Public Property ThermometerHeight() As Integer
      Get
        Return _thermometerHeight
      End Get
      Set(ByVal Value As Integer)
        _thermometerHeight = Value
      End Set
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs(New String() {"Read and Identify", "Shade to Show"})> _
    Public Property Activity() As ReadingThermometersActivityEnumeration
      Get
        Return _activity
      End Get
      Set(ByVal Value As ReadingThermometersActivityEnumeration)
        _activity = Value
      End Set
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs(New String() {"Fahrenheit", "Celsius", "Mixed"})> _
    Public Property Scale() As ReadingThermometersScaleEnumeration
      Get
        Return _scale
      End Get
      Set(ByVal Value As ReadingThermometersScaleEnumeration)
        _scale = Value
      End Set
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs(New String() {"", ""})> _
    Public Property TaskAppropriateScale() As Boolean
      Get
        Return _taskAppropriateScale
      End Get
      Set(ByVal Value As Boolean)
        _taskAppropriateScale = Value
      End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Base rows come first from GetInitialProperties and GetFinalProperties closes the grid. The
    ''' Tag on each row marks what an edit triggers: Activity and the range rows are tagged
    ''' ExerciseSetGenerate (new random data), Scale and TaskAppropriateScale ExerciseSetUpdate
    ''' (existing temperatures kept, only scale fields reset), and height Refresh.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
      If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
      Dim parentEnumerator As PropertyEnumerator = Nothing
      Dim objectEnumerator As PropertyEnumerator = Nothing
      Dim enumerator As PropertyEnumerator = Nothing
      Dim displayHint = ""

      parentEnumerator = GetInitialProperties(propGrid)

      '  Append the new object's properties               
      objectEnumerator = propGrid.AppendProperty(parentEnumerator, _
                                                  3, _
                                                  "Task", _
                                                  Me, _
                                                  "Activity", _
                                                  "")
      objectEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      objectEnumerator.Property.Value.Look = New PropertyRadioButtonLook()
      ' Row height grows with the number of choices so every radio button gets its own line: two
      ' for Activity, three for Scale.
      objectEnumerator.Property.HeightMultiplier = objectEnumerator.Property.Value.GetDisplayedValues().Length
      objectEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
      objectEnumerator.Property.Comment = "Select between reading the thermometer scale and identifying " & _
                                          "the displayed temperature and shading the thermometer to show the provided temperature."

      '  Append the new object's properties               
      objectEnumerator = propGrid.AppendProperty(parentEnumerator, _
                                            3, _
                                            "Scale", _
                                            Me, _
                                            "Scale", _
                                            "")
      objectEnumerator.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      objectEnumerator.Property.Value.Look = New PropertyRadioButtonLook()
      objectEnumerator.Property.HeightMultiplier = objectEnumerator.Property.Value.GetDisplayedValues().Length
      objectEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
      objectEnumerator.Property.Comment = "Select between identifying temperatures on the Fahrenheit scale or Celsius scale."

      objectEnumerator = propGrid.AppendProperty(parentEnumerator, _
                                                 2, _
                                                 "Show Only Scale for Task", _
                                                 Me, _
                                                 "TaskAppropriateScale", _
                                                 "")
      objectEnumerator.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      objectEnumerator.Property.Value.Look = New PropertyCheckboxLook()
      objectEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
      objectEnumerator.Property.Comment = "Show only the scale appropriate to the selected task."

      '  Append the new object's properties               
      objectEnumerator = propGrid.AppendProperty(parentEnumerator, _
                                                 5, _
                                                 "Thermometer Height", _
                                                 Me, _
                                                 "ThermometerHeight", _
                                                 "")
      objectEnumerator.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      objectEnumerator.Property.Tag = PropertyTagEnumeration.Refresh
      objectEnumerator.Property.Comment = "Sets the height of the thermometers in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 300 - 800."

      enumerator = propGrid.AppendSubCategory(parentEnumerator, 1, "Fahrenheit Range")
      ' Formats the bounds with "N0" in the current culture, giving text such as "-40 to 120"; the
      ' hint is then shared by both rows of this subcategory.
      displayHint = (-40).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 120.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

      objectEnumerator = propGrid.AppendProperty(enumerator, _
                                               1, _
                                               "Range High", _
                                               Me, _
                                               "FahrenheitRangeHigh", _
                                               "")
      objectEnumerator.Property.Comment = "Sets the high end of the value range. Valid range: " & displayHint
      objectEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      objectEnumerator = propGrid.AppendProperty(enumerator, _
                                               1, _
                                               "Range Low", _
                                               Me, _
                                               "FahrenheitRangeLow", _
                                               "")
      objectEnumerator.Property.Comment = "Sets the low end of the value range. Valid range: " & displayHint
      objectEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      enumerator = propGrid.AppendSubCategory(parentEnumerator, 1, "Celsius Range")
      displayHint = (-40).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & 50.ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

      objectEnumerator = propGrid.AppendProperty(enumerator, _
                                               1, _
                                               "Range High", _
                                               Me, _
                                               "CelsiusRangeHigh", _
                                               "")
      objectEnumerator.Property.Comment = "Sets the high end of the value range. Valid range: " & displayHint
      objectEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

      objectEnumerator = propGrid.AppendProperty(enumerator, _
                                               1, _
                                               "Range Low", _
                                               Me, _
                                               "CelsiusRangeLow", _
                                               "")
      objectEnumerator.Property.Comment = "Sets the low end of the value range. Valid range: " & displayHint
      objectEnumerator.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate


      GetFinalProperties(propGrid)
    End Sub

    ''' <summary>
    ''' Sets defaults for a new set, with two exercises generated unless NumberOfExercises is
    ''' changed.
    ''' </summary>
    Sub New()
      ElementName = "Measurement.ReadingThermometers"
      Name = "Reading Thermometers"
      NumberOfExercises = 2
      Instructions.Text = "Identify the temperature for each thermometer."
      HasAnswerBank = False
      HasDuplicateWarning = False
    End Sub
    ''' <summary>
    ''' Data must exist before exercises are built from it, and exercises must exist before their
    ''' structure is created, so this order cannot be rearranged.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
      GenerateNewData()
      CreateExercises()
      CreateStructure()
      MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' After a file is read, ValueSets holds the loaded data but Items does not yet, so exercises
    ''' are rebuilt and formatted here before the base setup receives the width.
    ''' </summary>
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

    Public Overrides Sub ExerciseSetUpdate()
      UpdateValueSets()
      MyBase.ExerciseSetUpdate()
    End Sub
    ''' <summary>
    ''' Replaces all value sets with NumberOfExercises new ones; if NumberOfExercises is zero or
    ''' less the collection ends empty. Each set holds both a Fahrenheit and a Celsius value, but
    ''' only the one for its scale is checked for duplicates.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
      ValueSets.Clear()
      Dim valueSet As ReadingThermometersValueSet
      Dim fahrenheitRangeLowLocal As Integer = FahrenheitRangeLow
      Dim fahrenheitRangeHighLocal As Integer = FahrenheitRangeHigh
      Dim celsiusRangeLowLocal As Integer = CelsiusRangeLow
      Dim celsiusRangeHighLocal As Integer = CelsiusRangeHigh
      Dim fahrenheitValue As Integer
      Dim celsiusValue As Integer
      Dim nextValue As Integer

      ' Maximum and minimum value do not have to be in a particular
      ' order.
      fahrenheitRangeLowLocal = ZallaLor.MathResourceStudio6.MyMath.Utilities.CheckMinValue(fahrenheitRangeLowLocal, fahrenheitRangeHighLocal)
      celsiusRangeLowLocal = ZallaLor.MathResourceStudio6.MyMath.Utilities.CheckMinValue(celsiusRangeLowLocal, celsiusRangeHighLocal)

      'Clear duplicate check
      DuplicateCount = 0

      ' One value set per exercise, in the order the exercises will be shown.
      For i As Integer = 0 To NumberOfExercises - 1
        valueSet = New ReadingThermometersValueSet
        valueSet.Activity = CInt(Activity)
        valueSet.ScaleForTask = TaskAppropriateScale
        Select Case Scale
          Case ReadingThermometersScaleEnumeration.Fahrenheit
            valueSet.Scale = 0
          Case ReadingThermometersScaleEnumeration.Celsius
            valueSet.Scale = 1
          Case ReadingThermometersScaleEnumeration.Mixed
            ' Under Mixed, each value set gets its own scale from MyRandom.Next(2), so one page
            ' can mix both scales.
            valueSet.Scale = MyRandom.Next(2)
        End Select

        ' Up to 101 draws look for a value not yet used. If every draw is a duplicate, the last
        ' pair drawn is kept: a Fahrenheit range of 0 to 5 with ten exercises allows only six
        ' distinct values, so later sets repeat.
        For j As Integer = 0 To 100
          fahrenheitValue = MyRandom.Next(fahrenheitRangeLowLocal, fahrenheitRangeHighLocal + 1)
          celsiusValue = MyRandom.Next(celsiusRangeLowLocal, celsiusRangeHighLocal + 1)
          valueSet.FahrenheitValue = fahrenheitValue
          valueSet.CelsiusValue = celsiusValue

          If valueSet.Scale = 0 Then
            nextValue = fahrenheitValue
          Else
            nextValue = celsiusValue
          End If

          ' The comparison is by number only, across scales: if an earlier set is Celsius with 20
          ' and this set is Fahrenheit and draws 20, the draw counts as a duplicate.
          If Not IsDuplicate(nextValue, ValueSets) Then
            Exit For
          End If
        Next
        ' Added whether or not a unique value was found.
        ValueSets.Add(valueSet)
      Next
    End Sub
    ''' <summary>
    ''' Returns False for Nothing or an empty collection; otherwise compares against each existing
    ''' set's Fahrenheit or Celsius value, chosen by that set's own Scale (0 means Fahrenheit).
    ''' </summary>
    Private Function IsDuplicate(ByVal newValue As Integer, ByVal values As TCollection(Of ReadingThermometersValueSet)) As Boolean
      If values IsNot Nothing Then
        For i = 0 To values.Count - 1
          If values.Item(i).Scale = 0 Then
            If newValue = values.Item(i).FahrenheitValue Then
              Return True
            End If
          Else
            If newValue = values.Item(i).CelsiusValue Then
              Return True
            End If
          End If
        Next
      End If
      Return False
    End Function

    ''' <summary>
    ''' Discards all current items and builds one exercise per value set, recording its position in
    ''' ExerciseIndex.
    ''' </summary>
    Public Sub CreateExercises()
      Dim exerciseNumber As Integer
      Dim newExercise As ReadingThermometersExercise

      Items.Clear()

      'Create new exercises
      For exerciseNumber = 0 To ValueSets.Count - 1
        newExercise = New ReadingThermometersExercise(ValueSets.Item(exerciseNumber), 0)
        newExercise.ExerciseIndex = exerciseNumber
        Items.Add(newExercise)
      Next
    End Sub
    ''' <summary>
    ''' Every item in Items is treated as an Exercise here.
    ''' </summary>
    Public Sub CreateStructure()
      Dim newExercise As Exercise

      For Each newExercise In Items
        newExercise.CreateStructure()
      Next
    End Sub

    ''' <summary>
    ''' Keeps each set's temperatures and resets only its scale fields. Under Mixed the scale is
    ''' drawn again for every set on each update, so the scale of a set can change.
    ''' </summary>
    Private Sub UpdateValueSets()
      For Each valueSet In ValueSets
        ' ScaleForTask is set here for existing data and in GenerateNewData for freshly generated
        ' data.
        valueSet.ScaleForTask = TaskAppropriateScale
        Select Case Scale
          Case ReadingThermometersScaleEnumeration.Fahrenheit
            valueSet.Scale = 0
          Case ReadingThermometersScaleEnumeration.Celsius
            valueSet.Scale = 1
          Case ReadingThermometersScaleEnumeration.Mixed
            valueSet.Scale = MyRandom.Next(2)
        End Select
      Next
    End Sub

    ''' <summary>
    ''' Each item is cast to ReadingThermometersExercise, then receives format and height, its
    ''' number font, dimensions and answer-line options in that order.
    ''' </summary>
    Public Sub RefreshStructure()
      Dim newExercise As ReadingThermometersExercise

      For Each newExercise In Items
        newExercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ThermometerHeight)
        newExercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        newExercise.CalculateDimensions()
        newExercise.SetAnswerLineOptions(Appearance.AnswerLines)
      Next
    End Sub

    ''' <summary>
    ''' Takes a scrambled ordering of indexes and rebuilds ValueSets from clones in that order. For
    ''' example, with three sets and a scrambled list 2, 0, 1, the new order is set 2, set 0, set 1.
    ''' Exercises are then recreated from the reordered sets, so ExerciseIndex follows the new
    ''' order.
    ''' </summary>
    Public Overrides Sub Shuffle()
      Dim shuffledValueSets As New TCollection(Of ReadingThermometersValueSet)
      Dim exercises As New ItemCollection
      Dim scrambledIndex As Integer
      Dim newScrambledIndex As TCollection(Of Integer)

      newScrambledIndex = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
      For currentIndex As Integer = 0 To ValueSets.Count - 1
        scrambledIndex = newScrambledIndex(currentIndex)
        shuffledValueSets.Add(DirectCast(ValueSets(scrambledIndex).Clone(), ReadingThermometersValueSet))
        exercises.Add(DirectCast(Items(scrambledIndex).Clone(), Exercise))
      Next

      ' Both collections are emptied only after the clones exist, since the loop above reads from
      ' them by the old indexes.
      ValueSets.Clear()
      Items.Clear()

      For Each valueSet In shuffledValueSets
        ValueSets.Add(DirectCast(valueSet.Clone(), ReadingThermometersValueSet))
      Next

      CreateExercises()
      CreateStructure()
    End Sub
    ''' <summary>
    ''' Writes the outer element, the "General" properties and base data, then a ValueSets element
    ''' with one child per value set. ReadElement expects exactly this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")
      writer.WriteStartElement(ElementName, "http://www.zallalor.com")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteElement(writer)

      ' ValueSets
      writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
      For Each valueSet In ValueSets
        writer = valueSet.WriteXml(writer)
      Next
      writer.WriteEndElement()
      ' The first end closes ValueSets, the second closes the outer element.
      writer.WriteEndElement()

      Return writer
    End Function
    ''' <summary>
    ''' Writes settings only; no value sets are stored, unlike WriteElement.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If writer Is Nothing Then Throw New ArgumentNullException("writer")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteOptions(writer)
      Return writer
    End Function
    ''' <summary>
    ''' Reads settings and base data, then finds the first ValueSets descendant and reads each of
    ''' its child elements as one value set, passing that child's own elements to ReadXml. Sets are
    ''' appended to any already in ValueSets; Items is not built here.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
      Dim newValueSet As ReadingThermometersValueSet

      If iterator IsNot Nothing Then
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        Dim valueSetIterator As XPathNodeIterator
        valueSetIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        valueSetIterator.MoveNext()
        valueSetIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)

        ' An empty ValueSets element leaves the collection unchanged.
        If valueSetIterator.Count > 0 Then
          While valueSetIterator.MoveNext()
            newValueSet = New ReadingThermometersValueSet
            Dim itemIterator As XPathNodeIterator
            itemIterator = valueSetIterator.Current.SelectChildren(XPathNodeType.Element)
            newValueSet.ReadXml(itemIterator)
            ValueSets.Add(newValueSet)
          End While
        End If

      End If

    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
      If iterator IsNot Nothing Then
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
      End If
    End Sub

    ''' <summary>
    ''' Returns False for Nothing, for items that are not exercises and for exercises of another
    ''' type; otherwise the result of the exercise's own Edit.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
      If item IsNot Nothing Then
        If item.ItemType = ItemTypeEnumeration.Exercise Then
          Dim exercise As ReadingThermometersExercise = TryCast(item, ReadingThermometersExercise)
          If exercise IsNot Nothing Then
            Return exercise.Edit()
          End If
        End If
      End If
      Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone copies the field reference, so _valueSets is replaced with the result of
    ''' ValueSets.Clone() to keep the copy from holding the same collection object as the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
      Dim returnThis As ReadingThermometers

      returnThis = DirectCast(MemberwiseClone(), ReadingThermometers)
      returnThis._valueSets = DirectCast(ValueSets.Clone(), TCollection(Of ReadingThermometersValueSet))

      ' The base Clone overload receives the partly built copy and its result is what gets
      ' returned.
      returnThis = DirectCast(Clone(returnThis), ReadingThermometers)
      Return returnThis
    End Function

#End Region

  End Class
End Namespace
