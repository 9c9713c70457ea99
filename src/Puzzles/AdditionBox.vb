' Builds and manages addition-box puzzles, each a table of values in which some are hidden, from
' the range, size, distribution, decimal and hidden-percentage settings shown in the property
' grid. AdditionBox keeps the generated tables in ValueSets and wraps each one in an
' AdditionBoxExercise, which builds, formats, positions and draws its own table. Generation runs
' GenerateNewData, CreateExercises, CreateStructure and then the base step, in that order; after a
' file is opened, exercises are rebuilt from the loaded ValueSets instead of fresh data. Saving
' writes the settings, then the base data, then every value set, and ReadElement expects that same
' layout.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports System.CodeDom
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Drawing.Text
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace Puzzles
''' <summary>Represents an addition box exercise set.</summary>
Public Class AdditionBox
  Inherits DocData.ExerciseSet
  ''' <summary>
  ''' Holds the generated data. Items is rebuilt from this collection, and it is the only exercise
  ''' data written to XML.
  ''' </summary>
  Private _valueSets As New TCollection(Of AdditionBoxValueSet)
  Private _boxSize As AdditionBoxSizeEnumeration = AdditionBoxSizeEnumeration.FourX
  Private _hidden As AdditionBoxHiddenEnumeration = AdditionBoxHiddenEnumeration.Fifty
  Private _rangeHigh As Integer = 10
  Private _rangeLow As Integer = 1
  Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
  ''' <summary>
  ''' Kept as text and passed unchanged to ApplyValues when tables are filled.
  ''' </summary>
  Private _decimals As String = CStr(0)

  'Properties
  Public ReadOnly Property ValueSets As TCollection(Of AdditionBoxValueSet)
    Get
      Return _valueSets
    End Get
  End Property

  <Browsable(True)>
  <PropertyValueDisplayedAs("2 x 2", "3 x 3", "4 x 4", "5 x 5", "6 x 6", "7 x 7", "8 x 8", "9 x 9", "10 x 10")>
  Public Property BoxSize As AdditionBoxSizeEnumeration
    Get
      Return _boxSize
    End Get
    Set(value As AdditionBoxSizeEnumeration)
      _boxSize = value
    End Set
  End Property

  <Browsable(True)>
  <PropertyValueDisplayedAs("10%", "20%", "30%", "40%", "50%", "60%", "70%", "80%")>
  Public Property Hidden As AdditionBoxHiddenEnumeration
    Get
      Return _hidden
    End Get
    Set(value As AdditionBoxHiddenEnumeration)
      _hidden = value
    End Set
  End Property

  ''' <summary>
  ''' The attribute limits grid input to -999 through 999, but the setter does not check the value,
  ''' and RangeLow may end up above it; GenerateNewData runs the low value through CheckMinValue
  ''' together with high before using either.
  ''' </summary>
  <Browsable(True)>
  <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
  Public Property RangeHigh As Integer
    Get
      Return _rangeHigh
    End Get
    Set(value As Integer)
      _rangeHigh = value
    End Set
  End Property

  <Browsable(True)>
  <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
  Public Property RangeLow As Integer
    Get
      Return _rangeLow
    End Get
    Set(value As Integer)
      _rangeLow = value
    End Set
  End Property

  <Browsable(True)>
  <PropertyValueDisplayedAs("Normal", "Balanced")>
  Public Property Distribution As DistributionEnumeration
    Get
      Return _distribution
    End Get
    Set(value As DistributionEnumeration)
      _distribution = value
    End Set
  End Property

  <Browsable(True)>
  <TypeConverter(GetType(ConverterGeneric))>
  <Editor(GetType(EditorDecimalPlaces), GetType(UITypeEditor))>
  Public Property Decimals As String
    Get
      Return _decimals
    End Get
    Set(value As String)
      _decimals = value
    End Set
  End Property


  'Public Methods
  Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
    If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

    Dim parent As PropertyEnumerator = Nothing
    Dim child As PropertyEnumerator = Nothing

    'PropertyCategoryEnumeration.General
    parent = GetInitialProperties(propGrid)
    ' Every setting added here is tagged ExerciseSetGenerate, and each has its own comment text
    ' for the grid.
    child = propGrid.AppendProperty(parent, 3, "Box Size", Me, "BoxSize", "")
    child.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    child.Property.Value.Look = New PropertyRadioButtonLook
    ' The row height scales with the number of options so that all the radio buttons fit, e.g.
    ' nine rows for the nine box sizes from 2 x 2 to 10 x 10.
    child.Property.HeightMultiplier = child.Property.Value.GetDisplayedValues.Length
    child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    child.Property.Comment = "Sets the size of the addition box as number of rows by number of columns."
    ' Uses current-culture "N0" formatting, so the text follows the user's number style. The
    ' bounds are written out by hand and have to be kept equal to the PropertyValidator limits.
    Dim range As String = (-999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)
    child = propGrid.AppendProperty(parent, 1, "Range High", Me, "RangeHigh", "")
    child.Property.Comment = "Sets the high end of the value range. Valid values: " & range
    child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    child = propGrid.AppendProperty(parent, 1, "Range Low", Me, "RangeLow", "")
    child.Property.Comment = "Sets the low end of the value range. Valid values: " & range
    child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    child = propGrid.AppendProperty(parent, 3, "Distribution", Me, "Distribution", "")
    child.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    child.Property.Value.Look = New PropertyRadioButtonLook
    child.Property.HeightMultiplier = child.Property.Value.GetDisplayedValues.Length
    child.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
    child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    child = propGrid.AppendProperty(parent, 8001, "Decimals", Me, "Decimals", "")
    child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    child.Property.Comment = "Sets the number of decimal places in the numbers."
    child = propGrid.AppendProperty(parent, 3, "Hidden Values", Me, "Hidden", "")
    child.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    child.Property.Value.Look = New PropertyRadioButtonLook
    child.Property.HeightMultiplier = child.Property.Value.GetDisplayedValues.Length
    child.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
    child.Property.Comment = "Sets the approximate percentage of values that are hidden."

    'Goes last
    GetFinalProperties(propGrid)

  End Sub

  ''' <summary>
  ''' Defaults to a single exercise with no answer bank.
  ''' </summary>
  Public Sub New()
    ElementName = "Puzzles.AdditionBox"
    Name = "Addition Box"
    NumberOfExercises = 1
    Instructions.Text = "Solve."
    HasAnswerBank = False
  End Sub

  ''' <summary>
  ''' Order matters: the exercises wrap the value sets just created, and their structure can only be
  ''' built once the exercises exist.
  ''' </summary>
  Public Overrides Sub ExerciseSetGenerate()
    GenerateNewData()
    CreateExercises()
    CreateStructure()
    MyBase.ExerciseSetGenerate()
  End Sub

  ''' <summary>
  ''' The value sets come from ReadElement, so no new data is generated here; width is used only by
  ''' the base call.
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
    RefreshStructure()
    MyBase.ExerciseSetUpdate()
  End Sub

  Public Overrides Sub GenerateNewData()

    Dim currentValueSet As AdditionBoxValueSet
    'Get the integers
    Dim low As Integer = RangeLow
    Dim high As Integer = RangeHigh

    'Check low and high
    low = MyMath.Utilities.CheckMinValue(low, high)

    'Generate value sets
    ValueSets.Clear()
    DuplicateCount = 0
    Dim iterations As Integer
    ' Each exercise slot gets exactly one value set. A unique table is added and the loop ends. A
    ' duplicate increments iterations, and on the attempt where iterations is 50 (the 51st try)
    ' the duplicate is added anyway and counted. iterations then becomes 51, which ends the loop.
    For index As Integer = 0 To NumberOfExercises - 1
      iterations = 0
      Do
        currentValueSet = New AdditionBoxValueSet
        currentValueSet.BoxSize = BoxSize
        currentValueSet.ValuesTable.Build(BoxSize)
        currentValueSet.ValuesTable.ApplyValues(low, high, Hidden, MyRandom, Distribution, Decimals)
        currentValueSet.ValuesTable.CalculateAnswers()

        If Not IsDuplicate(currentValueSet) Then
          ValueSets.Add(currentValueSet)
          Exit Do
        Else
          If iterations = 50 Then
            ValueSets.Add(currentValueSet)
            DuplicateCount += 1
          End If
        End If
        iterations += 1
      Loop Until iterations > 50
    Next

    ' ShowDuplicates is only ever set to True here and is never cleared by this method.
    If DuplicateCount > 0 Then 'We've gone through all possibilities
      Me.ShowDuplicates = True
    End If

  End Sub

  ''' <summary>
  ''' A candidate matches a stored set when every cell Value of the stored set equals the
  ''' candidate's cell at the same index; only Value is compared. The first match returns True, and
  ''' an empty ValueSets returns False.
  ''' </summary>
  Private Function IsDuplicate(ByVal valueSet As AdditionBoxValueSet) As Boolean
    For i = 0 To ValueSets.Count - 1
      Dim same As Boolean = True
      For c = 0 To ValueSets(i).ValuesTable.Cells.Count - 1
        If Not (ValueSets(i).ValuesTable.Cells(c).Value = valueSet.ValuesTable.Cells(c).Value) Then
          same = False
          Exit For
        End If
      Next
      If same Then Return True
    Next
    Return False
  End Function

  ''' <summary>
  ''' Creates one exercise per value set, with ExerciseIndex equal to its position. Each exercise
  ''' keeps the very value set object it was given, not a copy.
  ''' </summary>
  Public Sub CreateExercises()
    Items.Clear()
    Dim index As Integer
    Dim exercise As AdditionBoxExercise
    For index = 0 To ValueSets.Count - 1
      exercise = New AdditionBoxExercise(ValueSets.Item(index))
      exercise.ExerciseIndex = index
      Items.Add(exercise)
    Next index
  End Sub

  Public Sub CreateStructure()
    For Each _Exercise As Exercise In Items
      _Exercise.CreateStructure()
    Next
  End Sub

  ''' <summary>
  ''' Fonts, colors and numbering are applied to every exercise before any dimensions are computed,
  ''' because CalculateDimensions reads the table size that the formatting step sets.
  ''' </summary>
  Public Sub RefreshStructure()
    Dim exercise As AdditionBoxExercise

    For Each exercise In Items
      exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
      exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
    Next
    For Each exercise In Items
      exercise.CalculateDimensions()
    Next
  End Sub

  ''' <summary>
  ''' Reorders the exercises with a scrambled index list. For example, three sets with indices
  ''' {2,0,1} come out as set 2, set 0, set 1. Value sets are cloned into the new order and the
  ''' exercises and their structures are rebuilt from them.
  ''' </summary>
  Public Overrides Sub Shuffle()
    Dim temp_table As New TCollection(Of AdditionBoxValueSet)
    Dim temp_exercises As New ItemCollection
    Dim scrambledValues As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
    For i = 0 To ValueSets.Count - 1
      temp_table.Add(ValueSets.Item(scrambledValues(i)).Clone)
      temp_exercises.Add(Items.Item(scrambledValues(i)).Clone)
    Next
    ValueSets.Clear()
    Items.Clear()
    For Each a In temp_table
      ValueSets.Add(a.Clone)
    Next
    CreateExercises()
    CreateStructure()
  End Sub

  ''' <summary>
  ''' Writes the General properties, then the base class data, then a ValueSets wrapper holding each
  ''' set's own XML, all in the same namespace.
  ''' </summary>
  Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
    If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

    writer.WriteStartElement(ElementName, "http://www.zallalor.com")

    'Write properties for Doc
    writer = XmlUtilities.WriteProperties(writer, Me, "General")

    'Let base class write its properties
    writer = MyBase.WriteElement(writer)

    'Write ValueSets
    writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
    For Each valueSet In ValueSets
      writer = valueSet.WriteXml(writer)
    Next
    writer.WriteEndElement() 'ValueSets

    writer.WriteEndElement() 'AdditionBox
    Return writer
  End Function

  ''' <summary>
  ''' Writes only the settings and the base options, with no value sets, unlike WriteElement.
  ''' </summary>
  Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
    If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
    'Write general properties
    writer = XmlUtilities.WriteProperties(writer, Me, "General")
    writer = MyBase.WriteOptions(writer)
    Return writer
  End Function

  ''' <summary>
  ''' Returns without doing anything when iterator is Nothing. It reads the settings and base data,
  ''' then finds the first ValueSets descendant and hands the child elements of each of its children
  ''' to a new value set. Loaded sets are appended to whatever ValueSets already holds.
  ''' </summary>
  Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
    If iterator Is Nothing Then Return
    XmlUtilities.ReadProperties(iterator, Me, "General")
    MyBase.ReadElement(iterator)

    Dim iterator1 As XPathNodeIterator
    Dim iterator2 As XPathNodeIterator
    Dim valueSet As AdditionBoxValueSet

    'Read Value Sets
    iterator1 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
    iterator1.MoveNext()
    iterator2 = iterator1.Current.SelectChildren(XPathNodeType.Element)
    If iterator2.Count > 0 Then
      While iterator2.MoveNext()
        valueSet = New AdditionBoxValueSet
        iterator1 = iterator2.Current.SelectChildren(XPathNodeType.Element)
        valueSet.ReadXml(iterator1)
        ValueSets.Add(valueSet)
      End While
    End If

  End Sub

  Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
    If iterator Is Nothing Then Return
    XmlUtilities.ReadProperties(iterator, Me, "General")
    MyBase.ReadOptions(iterator)
  End Sub

  ''' <summary>
  ''' Returns True only for an AdditionBoxExercise whose Edit reports a change, and in that case
  ''' updates the answer-bank entry at the exercise's index with its formatted solution. Every other
  ''' case returns False.
  ''' </summary>
  Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
    If item IsNot Nothing Then
      If item.ItemType = ItemTypeEnumeration.Exercise Then
        Dim exercise As AdditionBoxExercise = TryCast(item, AdditionBoxExercise)
        If exercise IsNot Nothing Then
          If exercise.Edit Then
            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
            Return True
          End If
        End If
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' After the shallow copy, the value set collection is replaced with a clone so that the copy
  ''' does not share its list with the original. The copy is then passed to the Clone overload that
  ''' takes an object.
  ''' </summary>
  Public Overrides Function Clone() As Object

    Dim temp As AdditionBox

    temp = CType(MyBase.MemberwiseClone, AdditionBox)
    temp._valueSets = CType(ValueSets.Clone, TCollection(Of AdditionBoxValueSet))
    temp = CType(Clone(temp), AdditionBox)
    Return temp

  End Function

End Class

''' <summary>Represents an addition box exercise element.</summary>
Public Class AdditionBoxExercise
  Inherits Exercise
  ''' <summary>
  ''' The table is the drawn form of the exercise and _valueSet is its data. The constructor
  ''' replaces the initial _valueSet.
  ''' </summary>
  Private _table As New AdditionBoxTable
  Private _valueSet As New AdditionBoxValueSet

  ''' <summary>
  ''' Stores a reference, so this exercise and the parent's ValueSets share the same object.
  ''' </summary>
  Public Sub New(ByVal valueSet As AdditionBoxValueSet)
    _valueSet = valueSet
  End Sub

  ''' <summary>
  ''' Must run before RefreshStructureFormat and CalculateDimensions, which act on the built table.
  ''' </summary>
  Public Overrides Sub CreateStructure()
    _table.Build(_valueSet.ValuesTable)
  End Sub

  Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
    _table.Refresh(font, color, keyColor)
  End Sub

  ''' <summary>
  ''' The outer width adds the numbering area to the table, e.g. a table 200 wide with a numbering
  ''' area 30 wide gives 230.
  ''' </summary>
  Public Overrides Sub CalculateDimensions()
    InnerHeight = _table.Height
    InnerWidth = _table.Width
    OuterWidth = _table.Width + ExerciseNumberingAreaWidth

  End Sub


  ''' <summary>
  ''' The table starts to the right of the numbering area, so the exercise number sits to its left.
  ''' </summary>
  Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
    MyBase.SetLocationLeft(left, columnWidth)
    _table.SetLocationLeft(left + ExerciseNumberingAreaWidth)

  End Sub
  ''' <summary>
  ''' Me.Top is read after the base call has set it, so the table's top lines up with the exercise's
  ''' top.
  ''' </summary>
  Public Overrides Sub SetLocationTop(top As Integer)
    MyBase.SetLocationTop(top)
    _table.SetLocationTop(Me.Top)

  End Sub

  Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
    _table.RefreshKeyColor(keyColor)
  End Sub

  Public Overrides Function Edit() As Boolean
    Utilities.ShowNoEditorMessage()
    Return False
  End Function

  Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
    MyBase.AdjustLocationLeft(leftAdjustment)
    _table.AdjustLocationLeft(leftAdjustment)
  End Sub

  Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
    MyBase.AdjustLocationTop(topAdjustment)
    _table.AdjustLocationTop(topAdjustment)
  End Sub

  ''' <summary>
  ''' The value set, the table and the number label are all cloned, so the copy can be laid out and
  ''' drawn apart from the original.
  ''' </summary>
  Public Overrides Function Clone() As Object
    Dim temp As AdditionBoxExercise

    temp = CType(MyBase.MemberwiseClone, AdditionBoxExercise)
    temp._valueSet = CType(_valueSet.Clone, AdditionBoxValueSet)
    temp._table = CType(_table.Clone, AdditionBoxTable)
    temp.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)

    Return temp
  End Function

  ''' <summary>
  ''' The number and the table are drawn with the same offsets and zoom. Each receives drawKey, so
  ''' both can render the key view.
  ''' </summary>
  Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
    ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    _table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
  End Sub

  Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
    'Not used
    Return Nothing
  End Function

End Class

End Namespace
