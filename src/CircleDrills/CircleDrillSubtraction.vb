' Builds a worksheet of circle subtraction drills. Each exercise pairs one target number with ten
' ring numbers, drawn at random from separate ranges, distributions and decimal settings that the
' property grid exposes. GenerateNewData fills ValueSets, SetSolutions marks each set as
' subtraction and computes its answers, CreateExercises builds one CircleDrillExercise per value
' set in the same order, and CreateStructure and RefreshStructure lay those exercises out.
' ValueSets is the state every later step reads, so after it changes those steps must run in that
' order. Settings and value sets are written to and read back from XML, and LockEdit lets
' regeneration keep the existing targets.
Imports System.Xml.XPath
Imports VisualHint

Namespace CircleDrills

  Public Class CircleDrillSubtraction
    Inherits DocData.ExerciseSet

#Region " Private Variables "

    ''' <summary>
    ''' One value set per exercise, holding its target, ring numbers and direction. CreateExercises,
    ''' Shuffle and the XML methods all index exercises by their position in this collection.
    ''' </summary>
    Private _valueSets As New MyCollections.TCollection(Of CircleDrillValueSet)
    ''' <summary>
    ''' When True, GenerateNewData reuses the current targets and only draws targets for exercises
    ''' that have none yet.
    ''' </summary>
    Private _lockEdit As Boolean
    ''' <summary>
    ''' Target and ring numbers keep separate ranges, both 1 to 10 by default. The property
    ''' validators limit each bound to -9999 through 9999.
    ''' </summary>
    Private _targetRangeHigh As Integer = 10
    Private _targetRangeLow As Integer = 1
    Private _targetDistribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    Private _targetDecimals As String = 0
    Private _subtractionDirection As SubtractionDirectionEnumeration = SubtractionDirectionEnumeration.SubtractFromTarget
    Private _rangeHigh As Integer = 10
    Private _rangeLow As Integer = 1
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Balanced
    Private _decimals As String = 0
    ''' <summary>
    ''' Used only by RefreshStructure when formatting each drill. The validator keeps it between 100
    ''' and 700, and the default of 300 falls inside that range.
    ''' </summary>
    Private _circleDrillDisplaySize As Integer = 300

#End Region

#Region " Shared Variables "

#End Region

#Region " Enumerations "

    ''' <summary>
    ''' Stored on every value set through SubractionDirection. It decides whether ring numbers are
    ''' taken from the target or the target is taken from the ring numbers.
    ''' </summary>
    Enum SubtractionDirectionEnumeration
      SubtractFromTarget
      SubtractTarget
    End Enum

#End Region

#Region " Properties "

    Public ReadOnly Property ValueSets As MyCollections.TCollection(Of CircleDrillValueSet)
      Get
        Return _valueSets
      End Get
    End Property


    <ComponentModel.Browsable(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property LockEdit As Boolean
      Get
        Return _lockEdit
      End Get
      Set(value As Boolean)
        _lockEdit = value
      End Set
    End Property

    <ComponentModel.Browsable(True)>
    <SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
    Public Property TargetRangeHigh As Integer
      Get
        Return _targetRangeHigh
      End Get
      Set(value As Integer)
        _targetRangeHigh = value
      End Set
    End Property

    <ComponentModel.Browsable(True)>
    <SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
    Public Property TargetRangeLow As Integer
      Get
        Return _targetRangeLow
      End Get
      Set(value As Integer)
        _targetRangeLow = value
      End Set
    End Property

    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property TargetDistribution As Enumerations.DistributionEnumeration
      Get
        Return _targetDistribution
      End Get
      Set(value As Enumerations.DistributionEnumeration)
        _targetDistribution = value
      End Set
    End Property

    <ComponentModel.Browsable(True)>
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))>
    Public Property TargetDecimals As String
      Get
        Return _targetDecimals
      End Get
      Set(value As String)
        _targetDecimals = value
      End Set
    End Property


    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Subtract from Target", "Subtract Target")>
    Public Property SubtractionDirection As SubtractionDirectionEnumeration
      Get
        Return _subtractionDirection
      End Get
      Set(value As SubtractionDirectionEnumeration)
        _subtractionDirection = value
      End Set
    End Property

    <ComponentModel.Browsable(True)>
    <SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
    Public Property RangeHigh As Integer
      Get
        Return _rangeHigh
      End Get
      Set(value As Integer)
        _rangeHigh = value
      End Set
    End Property

    <ComponentModel.Browsable(True)>
    <SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), -9999, 9999)>
    Public Property RangeLow As Integer
      Get
        Return _rangeLow
      End Get
      Set(value As Integer)
        _rangeLow = value
      End Set
    End Property

    <ComponentModel.Browsable(True)>
    <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As Enumerations.DistributionEnumeration
      Get
        Return _distribution
      End Get
      Set(value As Enumerations.DistributionEnumeration)
        _distribution = value
      End Set
    End Property

    <ComponentModel.Browsable(True)>
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <ComponentModel.Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(Drawing.Design.UITypeEditor))>
    Public Property Decimals As String
      Get
        Return _decimals
      End Get
      Set(value As String)
        _decimals = value
      End Set
    End Property

    <ComponentModel.Browsable(True)>
    <SmartPropertyGrid.PropertyValidator(GetType(SmartPropertyGrid.PropertyValidatorMinMax), 100, 700)>
    Public Property CircleDrillDisplaySize As Integer
      Get
        Return _circleDrillDisplaySize
      End Get
      Set(value As Integer)
        _circleDrillDisplaySize = value
      End Set
    End Property

#End Region

#Region " Overridable Methods "

    ''' <summary>
    ''' Adds this sheet's entries between the base class's initial and final property groups. The
    ''' target and ring settings go into two subcategories that list the same kinds of fields.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
      If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

      Dim pe As SmartPropertyGrid.PropertyEnumerator = Nothing
      Dim spe As SmartPropertyGrid.PropertyEnumerator = Nothing
      Dim cpe As SmartPropertyGrid.PropertyEnumerator = Nothing

      pe = GetInitialProperties(propGrid)

      spe = propGrid.AppendProperty(pe, 5, "Drill Diameter", Me, "CircleDrillDisplaySize", "")
      spe.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
      ' The display size only affects RefreshStructure, so it carries the Refresh tag instead of
      ' the generate tag used by the value settings.
      spe.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
      spe.Property.Comment = "Sets the diameter of the circle drill in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 - 700."

      spe = propGrid.AppendProperty(pe, 3, "Subtraction Direction", Me, "SubtractionDirection", "")
      spe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      spe.Property.Value.Look = (New SmartPropertyGrid.PropertyRadioButtonLook)
      ' The height multiplier is set to the number of displayed choices so each radio button gets
      ' its own row. Two enum values give a height of 2.
      spe.Property.HeightMultiplier = spe.Property.Value.GetDisplayedValues().Length
      spe.Property.Comment = "Determines whether numbers are subtracted from the target number or the target number is susbtracted from the numbers."
      spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

      ' Formats the validator limits in the current culture for the help text. For example, an
      ' en-US culture yields "-9,999 to 9,999".
      Dim sMinMax As String = (-9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture) & " to " &
                               (9999).ToString("N0", System.Globalization.CultureInfo.CurrentCulture)

      cpe = propGrid.AppendSubCategory(pe, 1, "Target Number")

      ' The lock checkbox has no tag, unlike the range and distribution entries in this
      ' subcategory.
      spe = propGrid.AppendProperty(cpe, 2, "Locked", Me, "LockEdit", "")
      spe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
      spe.Property.Value.Look = (New SmartPropertyGrid.PropertyCheckboxLook)
      spe.Property.Comment = "Lock the target numbers at their current values. If locked, generating new values or making changes to range or distribution will have no effect on the target numbers."

      spe = propGrid.AppendProperty(cpe, 1, "Range High", Me, "TargetRangeHigh", "")
      spe.Property.Comment = "Sets the high end of the value range for the target number. Valid range: " & sMinMax
      spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

      spe = propGrid.AppendProperty(cpe, 1, "Range Low", Me, "TargetRangeLow", "")
      spe.Property.Comment = "Sets the low end of the value range for the target number. Valid range: " & sMinMax
      spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

      spe = propGrid.AppendProperty(cpe, 3, "Distribution", Me, "TargetDistribution", "")
      spe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      spe.Property.Value.Look = (New SmartPropertyGrid.PropertyRadioButtonLook)
      spe.Property.HeightMultiplier = spe.Property.Value.GetDisplayedValues().Length
      spe.Property.Comment = "Determines whether the target number has a normal or balanced distribution of values across the selected range."
      spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

      spe = propGrid.AppendProperty(cpe, 8001, "Decimals", Me, "TargetDecimals", "")
      spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
      spe.Property.Comment = "Sets the number of decimal places in the target number."

      cpe = propGrid.AppendSubCategory(pe, 1, "Ring Numbers")

      spe = propGrid.AppendProperty(cpe, 1, "Range High", Me, "RangeHigh", "")
      spe.Property.Comment = "Sets the high end of the value range for the ring numbers. Valid range: " & sMinMax
      spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

      spe = propGrid.AppendProperty(cpe, 1, "Range Low", Me, "RangeLow", "")
      spe.Property.Comment = "Sets the low end of the value range for the ring numbers. Valid range: " & sMinMax
      spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

      spe = propGrid.AppendProperty(cpe, 3, "Distribution", Me, "Distribution", "")
      spe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
      spe.Property.Value.Look = (New SmartPropertyGrid.PropertyRadioButtonLook)
      spe.Property.HeightMultiplier = spe.Property.Value.GetDisplayedValues().Length
      spe.Property.Comment = "Determines whether the ring numbers have a normal or balanced distribution of values across the selected range."
      spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

      spe = propGrid.AppendProperty(cpe, 8001, "Decimals", Me, "Decimals", "")
      spe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
      spe.Property.Comment = "Sets the number of decimal places in each ring number."

      GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor/Destructor "

    ''' <summary>
    ''' Sets the element name that WriteElement uses as the start tag. It also sets the default of
    ''' two exercises and turns off the answer bank and duplicate warning for this sheet type.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      ElementName = "CircleDrills.CircleDrillSubtraction"
      Name = "Circle Drills Subtraction"
      NumberOfExercises = 2
      Instructions.Text = "Subtract."
      HasAnswerBank = False
      HasDuplicateWarning = False
    End Sub

#End Region

#Region " Shared Methods "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Full regeneration path. New data comes first, then its solutions, then exercises and
    ''' structure built from those value sets, and the base class runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
      GenerateNewData()
      SetSolutions()
      CreateExercises()
      CreateStructure()
      MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After loading, the value sets already come from ReadElement, so no new data is drawn.
    ''' Solutions, exercises and layout are rebuilt from the loaded sets, and formatting is
    ''' refreshed before the base setup.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
      SetSolutions()
      CreateExercises()
      CreateStructure()
      RefreshStructure()
      MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base class refreshes first, then each exercise's formatting and dimensions are
    ''' recomputed.
    ''' </summary>
    Public Overrides Sub Refresh()
      MyBase.Refresh()

      RefreshStructure()
    End Sub

    ''' <summary>
    ''' Only recomputes answers on the existing value sets. The exercises themselves are not
    ''' rebuilt.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
      SetSolutions()
      MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub GenerateNewData()
      Dim valueSet As CircleDrillValueSet

      '----- create the TARGET numbers
      Dim targetLow As Integer = TargetRangeLow
      Dim targetHigh As Integer = TargetRangeHigh
      Dim target As Decimal
      Dim targetValues As New List(Of Decimal)

      ' The low bound is passed through CheckMinValue against the high bound before the digit
      ' ranges are built from the pair.
      targetLow = MyMath.Utilities.CheckMinValue(targetLow, targetHigh)
      Dim targetDigitRanges = MyMath.Utilities.SetRanges(targetLow, targetHigh)
      ' The multiplier array is indexed by GetRandomCounter100 below. Each drawn integer is scaled
      ' by one randomly chosen entry to apply the decimals setting.
      Dim aTargetDecimals() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(TargetDecimals, 100)


      '----- create the pool of RING values
      Dim ringValues As New ArrayList
      Dim ringLow As Integer = RangeLow
      Dim ringHigh As Integer = RangeHigh
      Dim ring As Decimal
      Dim ringValueSetValues As New List(Of Decimal)

      ringLow = MyMath.Utilities.CheckMinValue(ringLow, ringHigh)
      Dim ringDigitRanges = MyMath.Utilities.SetRanges(ringLow, ringHigh)
      Dim aRingDecimals() As Decimal = MyMath.Utilities.AcquireDecimalMultipliers(Decimals, 100)

      '----- exercises needing to be CREATED?
      Dim create As Integer = 0
      ' Unlocked: every target is drawn fresh. Locked: existing targets are copied first and only
      ' the shortfall is drawn. For example, with 5 exercises and 3 stored sets, 2 new targets are
      ' drawn, and with 2 exercises and 3 stored sets, none are drawn.
      If Not LockEdit Then
        create = NumberOfExercises
      Else
        create = NumberOfExercises - ValueSets.Count
        If create < 0 Then create = 0

        '----- get the current targets
        For i As Integer = 0 To ValueSets.Count - 1
          targetValues.Add(ValueSets.Item(i).Target)
        Next
      End If

      '----- create the new target values
      For i As Integer = 0 To create - 1
        Dim count As Integer = 0

        ' Redraws a target while it equals one already chosen. After 101 duplicate draws the loop
        ' gives up and keeps the duplicate, so a narrow range cannot loop forever.
        Do
          target = MyMath.Utilities.GetDistributedRandomInteger(targetLow,
                                                                targetHigh,
                                                                TargetDistribution,
                                                                targetDigitRanges)
          target *= aTargetDecimals(MyMath.Utilities.GetRandomCounter100())
          If Not IsDuplicate(target, targetValues) Then
            Exit Do
          Else
            count += 1
            If count > 100 Then Exit Do
          End If
        Loop
        targetValues.Add(target)
      Next


      '----- add target values to the value set object
      ValueSets.Clear()
      DuplicateCount = 0
      For ex = 0 To NumberOfExercises - 1
        valueSet = New CircleDrillValueSet
        valueSet.Target = targetValues.Item(ex)
        valueSet.SubractionDirection = SubtractionDirection
        ' The duplicate check for ring numbers covers only the current set, so different exercises
        ' may share ring values.
        ringValueSetValues.Clear()
        ' Each drill gets exactly ten ring numbers.
        For j = 0 To 9
          ' Allows up to 101 draws. If every draw repeats a value already in this set, the last
          ' draw is kept anyway.
          For count = 0 To 100
            ring = MyMath.Utilities.GetDistributedRandomInteger(ringLow,
                                                                ringHigh,
                                                                Distribution,
                                                                ringDigitRanges)

            ring *= aRingDecimals(MyMath.Utilities.GetRandomCounter100())
            If Not IsDuplicate(ring, ringValueSetValues) Then Exit For
          Next

          ringValueSetValues.Add(ring)
        Next

        valueSet.AddValues(ringValueSetValues)

        ValueSets.Add(valueSet)
      Next
    End Sub

    ''' <summary>
    ''' Uses Decimal equality, so 2.0 and 2 count as duplicates. A null list never reports a
    ''' duplicate.
    ''' </summary>
    Private Shared Function IsDuplicate(newValue As Decimal, values As List(Of Decimal)) As Boolean
      If values IsNot Nothing Then
        For i As Integer = 0 To values.Count - 1
          If newValue = values.Item(i) Then Return True
        Next
      End If

      Return False
    End Function

    ''' <summary>
    ''' The operation is set on every set before solving, because sets read from XML or cloned still
    ''' need it for CalculateSolution.
    ''' </summary>
    Private Sub SetSolutions()

      For Each valueSet In ValueSets
        valueSet.Operation = Enumerations.OperationEnumeration.Subtraction
        valueSet.CalculateSolution()
      Next
    End Sub

    ''' <summary>
    ''' Clears Items first so that repeated calls replace the exercises instead of adding to them.
    ''' The exercise at index ex is built from the value set at the same index.
    ''' </summary>
    Public Sub CreateExercises()
      Me.Items.Clear()
      For ex = 0 To ValueSets.Count - 1
        Dim exercise As New CircleDrillExercise(ValueSets(ex), 1)

        exercise.ExerciseIndex = ex

        Me.Items.Add(exercise)
      Next
    End Sub

    Public Sub CreateStructure()
      For Each exercise As MathResourceStudio6.Items.Exercise In Me.Items
        exercise.CreateStructure()
      Next
    End Sub

    Public Sub RefreshStructure()
      ' Each item is cast to CircleDrillExercise, which holds as long as Items was filled by
      ' CreateExercises. Dimensions are calculated last so they reflect the new fonts, colors and
      ' display size.
      For Each exercise As CircleDrillExercise In Items
        exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CircleDrillDisplaySize)
        exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        exercise.CalculateDimensions()
      Next
    End Sub

    Public Overrides Sub Shuffle()
      Dim nValueSets As New MyCollections.TCollection(Of CircleDrillValueSet)
      Dim nItems As New MathResourceStudio6.Items.ItemCollection
      ' GetScrambledIntegers supplies a permutation of the indices. Value set i of the new order
      ' is a clone of the set at iOrder(i).
      Dim iOrder As MyCollections.TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

      For i As Integer = 0 To ValueSets.Count - 1
        nValueSets.Add(DirectCast(ValueSets.Item(iOrder(i)).Clone(), CircleDrillValueSet))
        nItems.Add(DirectCast(Items(iOrder(i)).Clone(), MathResourceStudio6.Items.Exercise))
      Next

      ValueSets.Clear()
      Me.Items.Clear()

      For Each valueSet As CircleDrillValueSet In nValueSets
        ValueSets.Add(DirectCast(valueSet.Clone(), CircleDrillValueSet))

      Next

      ' The exercises are rebuilt from the reordered value sets, so the exercise order follows the
      ' shuffled sets.
      CreateExercises()
      CreateStructure()
    End Sub

#Region " XML "

    ''' <summary>
    ''' Writes the sheet's general properties and then the base class content inside the sheet
    ''' element. After those comes a ValueSets element with one child per set, which is the layout
    ''' ReadElement expects.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

      writer.WriteStartElement(ElementName, "http://www.zallalor.com")
      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteElement(writer)

      writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
      For i As Integer = 0 To ValueSets.Count - 1
        writer = ValueSets.Item(i).WriteXml(writer)
      Next
      writer.WriteEndElement() 'ValueSets

      writer.WriteEndElement()

      Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
      If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

      writer = XmlUtilities.WriteProperties(writer, Me, "General")
      writer = MyBase.WriteOptions(writer)

      Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
      If iterator Is Nothing Then Exit Sub

      ' Properties are read before the value sets so that SubtractionDirection is already loaded
      ' when it is copied onto each set below.
      XmlUtilities.ReadProperties(iterator, Me, "General")
      MyBase.ReadElement(iterator)

      ' Looks for the first ValueSets element under the current node and walks its element
      ' children. Each child's own elements are passed to the value set's ReadXml.
      Dim vsIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
      vsIterator.MoveNext()
      vsIterator = vsIterator.Current.SelectChildren(XPathNodeType.Element)

      If vsIterator.Count > 0 Then
        Do While vsIterator.MoveNext()
          Dim valueSet As New CircleDrillValueSet
          Dim valuesIterator As XPathNodeIterator = vsIterator.Current.SelectChildren(XPathNodeType.Element)
          valueSet.ReadXml(valuesIterator)
          valueSet.Operation = Enumerations.OperationEnumeration.Subtraction
          valueSet.SubractionDirection = SubtractionDirection
          ValueSets.Add(valueSet)
        Loop
      End If

    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
      If iterator Is Nothing Then Exit Sub

      XmlUtilities.ReadProperties(iterator, Me, "General")
      MyBase.ReadOptions(iterator)
    End Sub


#End Region

#Region " Edit Item "

    ''' <summary>
    ''' Only exercise items that are CircleDrillExercise instances can be edited. Any other item, or
    ''' a null item, returns False without change.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As MathResourceStudio6.Items.Item) As Boolean


      '----- check for null
      If item Is Nothing Then Return False

      Select Case item.ItemType
        Case Enumerations.ItemTypeEnumeration.Exercise
          Dim drillExercise As CircleDrillExercise = TryCast(item, CircleDrillExercise)

          If Not drillExercise Is Nothing Then Return drillExercise.Edit()
      End Select

      '----- no edit performed
      Return False
    End Function

#End Region

    Public Overrides Function Clone() As Object
      ' MemberwiseClone would leave both sheets sharing one value set collection, so the copy gets
      ' its own cloned collection before the base class finishes the clone.
      Dim sheet As CircleDrillSubtraction = DirectCast(Me.MemberwiseClone(), CircleDrillSubtraction)

      'copy all referenced objects
      sheet._valueSets = DirectCast(ValueSets.Clone(), MyCollections.TCollection(Of CircleDrillValueSet))

      sheet = DirectCast(MyBase.Clone(sheet), CircleDrillSubtraction)

      Return sheet
    End Function

#End Region


  End Class

End Namespace
