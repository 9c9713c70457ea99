' Builds a set of Roman numeral conversion exercises. GenerateNewData draws distinct random values
' in the chosen range and distribution, then fills in each question and answer in the chosen
' direction. CreateExercises wraps each value set in an exercise item whose index matches its
' position, and EditItem uses that index to update the answer bank. The settings and value sets
' are saved and loaded through XML with the base class. The Range, Conversion and Distribution
' settings are also shown in a property grid.
Option Explicit On
Option Infer Off
Option Strict On

Imports ZallaLor.MathResourceStudio6.GeneralUtilities
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml

Public Class RomanNumerals
    Inherits GeneralOperations

    ''' <summary>
    ''' Holds one value set per exercise, in the same order as Items after CreateExercises.
    ''' </summary>
    Private _valueSets As New TCollection(Of RomanNumeralsValueSet)
    Private _conversion As RomanNumeralsConversionType = RomanNumeralsConversionType.ArabicToRoman
    ''' <summary>
    ''' The range starts at 1 to 99 with a balanced distribution.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced

  Public ReadOnly Property ValueSets() As TCollection(Of RomanNumeralsValueSet)
    Get
      Return _valueSets
    End Get
  End Property

  ''' <summary>
  ''' The three display names map, in order, to the values of the conversion type for the
  ''' radio-button list.
  ''' </summary>
  <Browsable(True)>
  <PropertyValueDisplayedAs("Arabic to Roman", "Roman to Arabic", "Mixed")>
  Public Property Conversion() As RomanNumeralsConversionType
    Get
      Return _conversion
    End Get
    Set(ByVal Value As RomanNumeralsConversionType)
      _conversion = Value
    End Set
  End Property

  ''' <summary>
  ''' The grid validator limits each bound to 1 through 4999 by itself; nothing here checks that low
  ''' is at or below high.
  ''' </summary>
  <Browsable(True)> _
  <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4999)> _
  Public Property RangeHigh() As Integer
    Get
      Return (_rangeHigh)
    End Get
    Set(ByVal Value As Integer)
      _rangeHigh = Value
    End Set
  End Property

  <Browsable(True)> _
  <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 4999)> _
  Public Property RangeLow() As Integer
    Get
      Return (_rangeLow)
    End Get
    Set(ByVal Value As Integer)
      _rangeLow = Value
    End Set
  End Property

  <Browsable(True)> _
  <PropertyValueDisplayedAs("Normal", "Balanced")> _
  Public Property Distribution() As Enumerations.DistributionEnumeration
    Get
      Return (_distribution)
    End Get
    Set(ByVal Value As Enumerations.DistributionEnumeration)
      _distribution = Value
    End Set
  End Property

  '*************************************************************************************
  Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
    If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

    Dim anchor As PropertyEnumerator = Nothing
    Dim propEnum As PropertyEnumerator = Nothing

    ' New properties are added under the anchor that GetInitialProperties returns, and
    ' GetFinalProperties runs last to finish the grid.
    anchor = GetInitialProperties(propGrid)

    '---Conversion
    propEnum = propGrid.AppendProperty(anchor, 3, "Conversion", Me, "Conversion", "")
    propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    propEnum.Property.Value.Look = New PropertyRadioButtonLook
    ' Each displayed value gets its own row, so Conversion is three rows high and Distribution
    ' two.
    propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
    ' Every property here is tagged ExerciseSetGenerate.
    propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
    propEnum.Property.Comment = "Sets the conversion type."

    ' The range text is built in the current culture so it reads the same way the grid shows
    ' numbers, for example "1 to 4,999".
    Dim range As String = (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & _
                          (4999).ToString("N0", CultureInfo.CurrentCulture)

    '---Range High
    propEnum = propGrid.AppendProperty(anchor, 1, "Range High", Me, "RangeHigh", "")
    propEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & range
    propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    '---Range Low
    propEnum = propGrid.AppendProperty(anchor, 1, "Range Low", Me, "RangeLow", "")
    propEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & range
    propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    '---Distribution
    propEnum = propGrid.AppendProperty(anchor, 3, "Distribution", Me, "Distribution", "")
    propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
    propEnum.Property.Value.Look = New PropertyRadioButtonLook
    propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
    propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
    propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

    GetFinalProperties(propGrid)
  End Sub

  '*************************************************************************************
  Public Sub New()
    ElementName = "RomanNumerals"
    [Name] = "Roman Numerals"
    Instructions.Text = "Convert the values."
    HasAnswerBank = True
  End Sub

  '*************************************************************************************
  Public Overrides Sub GenerateNewData()
    ' Values must exist before SetQuestionsAnswers runs, because that method only fills in the
    ' sets already in ValueSets.
    GenerateValues()
    SetQuestionsAnswers()
  End Sub

  '*************************************************************************************
  Public Overrides Sub ExerciseSetUpdate()
    ' Solutions are calculated before the base update runs.
    CalculateSolutions()

    MyBase.ExerciseSetUpdate()
  End Sub

  '*************************************************************************************
  Private Sub GenerateValues()
    Dim roman As RomanNumeralsValueSet = Nothing
    Dim value As Integer = Nothing
    Dim k As Integer

    '---Set the starting value and ending value.
    Dim v1 As Integer = RangeLow
    Dim v2 As Integer = RangeHigh
    ' The low bound is passed through CheckMinValue against the high bound before any value is
    ' drawn.
    v1 = Utilities.CheckMinValue(v1, v2)

    Dim duplicate As Boolean
    Dim distributedRanges As TCollection(Of DigitRange) = Utilities.SetRanges(v1, v2)

    '---Remove the previous sets.
    ValueSets.Clear()

    ' The duplicate count starts again at zero on each run, so ShowDuplicates reflects only this
    ' draw.
    DuplicateCount = 0

    For i As Integer = 0 To NumberOfExercises - 1
      ' Each exercise gets up to 1001 draws (k from 0 to 1000). A value that matches none of the
      ' earlier sets is kept at once.
      k = 0
      Do
        value = Utilities.GetDistributedRandomInteger(v1, v2, Distribution, distributedRanges)

        ' For the first exercise this loop does not run, and duplicate keeps its earlier value,
        ' which is False.
        For j As Integer = 0 To i - 1
          If value = ValueSets(j).NumericValue Then
            duplicate = True
            Exit For
          Else
            duplicate = False
          End If
        Next

        If Not duplicate Then
          roman = New RomanNumeralsValueSet
          roman.NumericValue = value
          ValueSets.Add(roman)
          Exit Do
        ElseIf k = 1000 Then
          roman = New RomanNumeralsValueSet
          roman.NumericValue = value
          ValueSets.Add(roman)
          DuplicateCount += 1
        End If

        k += 1
      Loop Until k > 1000

    Next i

    ' ShowDuplicates is only ever set to True here, never cleared.
    If DuplicateCount > 0 Then
      ShowDuplicates = True
    End If
  End Sub

  '*************************************************************************************
  Private Sub SetQuestionsAnswers()
    Dim set1 As RomanNumeralsValueSet

    ' The three checks are separate, so a conversion value outside these three leaves questions
    ' and answers unchanged.
    If Conversion = RomanNumeralsConversionType.ArabicToRoman Then
      For Each set1 In ValueSets
        set1.Question = CStr(set1.NumericValue)
        set1.Answer = Utilities.ConvertToRoman(set1.NumericValue)
        set1.ArabicToRoman = True
      Next
    End If

    If Conversion = RomanNumeralsConversionType.RomanToArabic Then
      For Each set1 In ValueSets
        set1.Question = Utilities.ConvertToRoman(set1.NumericValue)
        set1.Answer = CStr(set1.NumericValue)
        set1.ArabicToRoman = False
      Next
    End If

    If Conversion = RomanNumeralsConversionType.Mixed Then
      For Each set1 In ValueSets
        ' A result of 0 gives a Roman-to-Arabic question. Any other result gives Arabic-to-Roman.
        Dim n As Integer = Utilities.GetRandomInteger(0, 2)
        If n = 0 Then
          set1.Question = Utilities.ConvertToRoman(set1.NumericValue)
          set1.Answer = CStr(set1.NumericValue)
          set1.ArabicToRoman = False
        Else
          set1.Question = CStr(set1.NumericValue)
          set1.Answer = Utilities.ConvertToRoman(set1.NumericValue)
          set1.ArabicToRoman = True
        End If
      Next
    End If
  End Sub

  '*************************************************************************************
  Public Overrides Sub CreateExercises()
    ' Items are rebuilt from scratch. Each item's ExerciseIndex is its position in ValueSets, and
    ' EditItem uses that to find the matching answer bank entry.
    Me.Items.Clear()

    Dim i As Integer

    For i = 0 To ValueSets.Count - 1
      Dim exercise As New RomanNumeralsExercise(ValueSets(i))
      exercise.ExerciseIndex = i
      Me.Items.Add(exercise)
    Next
  End Sub

  '*************************************************************************************
  Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
    If writer Is Nothing Then Throw New ArgumentNullException("writer")

    writer.WriteStartElement(ElementName, "http://www.zallalor.com")

    ' The element holds the General properties, then the base class content, then an Exercises
    ' element with one child per item.
    writer = XmlUtilities.WriteProperties(writer, Me, "General")

    writer = MyBase.WriteElement(writer)

    '---Exercises
    writer.WriteStartElement("Exercises", "http://www.zallalor.com")

    ' Every item must be a RomanNumeralsExercise; any other item type makes this loop's cast fail.
    For Each exercise As RomanNumeralsExercise In Me.Items
      writer = exercise.WriteXml(writer)
    Next exercise

    writer.WriteEndElement()

    writer.WriteEndElement()

    Return writer
  End Function

  '*************************************************************************************
  Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
    If writer Is Nothing Then Throw New ArgumentNullException("writer")

    ' Unlike WriteElement, this writes only the settings and base options, with no exercise data.
    writer = XmlUtilities.WriteProperties(writer, Me, "General")

    writer = MyBase.WriteOptions(writer)

    Return writer
  End Function

  '*************************************************************************************
  Public Overrides Sub ReadElement(ByVal iterator As XPath.XPathNodeIterator)
    If Not iterator Is Nothing Then
      XmlUtilities.ReadProperties(iterator, Me, "General")

      MyBase.ReadElement(iterator)

      '---Exercises
      Dim descendants As XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
      descendants.MoveNext()
      Dim itemChildren As XPath.XPathNodeIterator = descendants.Current.SelectChildren(XPath.XPathNodeType.Element)

      ' Read sets are added to whatever ValueSets already holds.
      If itemChildren.Count > 0 Then
        While itemChildren.MoveNext
          Dim set1 As RomanNumeralsValueSet = Nothing
          Dim exerciseChildren As XPath.XPathNodeIterator = itemChildren.Current.SelectChildren(XPath.XPathNodeType.Element)
          exerciseChildren.MoveNext()
          set1 = New RomanNumeralsValueSet
          Dim valueNodes As XPath.XPathNodeIterator = exerciseChildren.Current.SelectChildren(XPath.XPathNodeType.Element)
          ' Attributes are read by position, not by name. The order is numeric value (parsed in
          ' the invariant culture), then question, then answer, then the direction flag.
          valueNodes.Current.MoveToFirstAttribute()
          set1.NumericValue = Integer.Parse(valueNodes.Current.Value, CultureInfo.InvariantCulture)

          valueNodes.Current.MoveToNextAttribute()
          set1.Question = valueNodes.Current.Value

          valueNodes.Current.MoveToNextAttribute()
          set1.Answer = valueNodes.Current.Value

          valueNodes.Current.MoveToNextAttribute()
          set1.ArabicToRoman = CBool(valueNodes.Current.Value)

          ValueSets.Add(set1)
        End While
      End If
    End If
  End Sub

  '*************************************************************************************
  Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
    If Not iterator Is Nothing Then
      XmlUtilities.ReadProperties(iterator, Me, "General")

      MyBase.ReadOptions(iterator)
    End If
  End Sub

  '*************************************************************************************
  Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
    If item IsNot Nothing Then
      ' Only exercise items of the Roman numeral type can be edited. Anything else returns False.
      If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
        Dim gItem As RomanNumeralsExercise = TryCast(item, RomanNumeralsExercise)
        If gItem IsNot Nothing Then
          If gItem.Edit Then
            ' After a successful edit, the answer bank entry at the exercise's index is replaced
            ' with its new formatted solution.
            AnswerBank.ChangeAnswerBank(gItem.ExerciseIndex, gItem.AcquireFormattedSolution)
            Return True
          End If
        End If
      End If
    End If

    Return False
  End Function

  '*************************************************************************************
  Public Overloads Overrides Function Clone() As Object
    Dim roman As RomanNumerals = CType(MemberwiseClone(), RomanNumerals)

    ' MemberwiseClone copies only the reference to the value set collection, so the copy gets its
    ' own cloned collection.
    roman._valueSets = CType(ValueSets.Clone, TCollection(Of RomanNumeralsValueSet))

    ' The partial copy goes to the base class Clone, and its result is what is returned.
    roman = CType(MyBase.Clone(roman), RomanNumerals)

    Return roman
  End Function

End Class 'RomanNumerals
