' Defines an addition worksheet activity that generates pairs of addends, applies rounding,
' decimal places and currency formatting to them, turns each pair into an exercise, and saves and
' restores its settings and exercises as XML. AdvancedAddition keeps a NumberSet whose groups hold
' two Numbers: the first for addend 1 and the second for addend 2. GenerateNewData creates those
' groups, SetRounding, SetDecimalPlaces and SetFormatting adjust them in place, and
' CreateExercises wraps each group in an AdvancedAdditionExercise. Addend1Properties and
' Addend2Properties carry each addend's range, distribution and rounding choice, and they add
' their own property grid entries under the activity's category.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Globalization
Imports System.Linq
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid



''' <summary>
''' Addition activity over two addends. NumberSet, Items, Orientation, AnswerBank and the secondary
''' and final grid sections come from inherited members, and this class fills in its own settings
''' around them.
''' </summary>
Public Class AdvancedAddition
    Inherits AdvancedOperations

#Region "Properties"

    Private _addend1 As New Addend1Properties
    Private _addend2 As New Addend2Properties
    ''' <summary>
    ''' Kept as text, not a number. SetDecimalPlaces passes it to Utilities.GetDecimalPlaces to get
    ''' an array of decimal counts. The starting value is "0".
    ''' </summary>
    Private _decimals As String = CStr(0)
    ''' <summary>
    ''' When True, SetDecimalPlaces gives every number two decimal places whatever Decimals holds,
    ''' and GetProperties disables the Decimals entry.
    ''' </summary>
    Private _currency As Boolean

    Public Property Addend1 As Addend1Properties
        Get
            Return _addend1
        End Get
        Set(ByVal value As Addend1Properties)
            _addend1 = value
        End Set
    End Property

    Public Property Addend2 As Addend2Properties
        Get
            Return _addend2
        End Get
        Set(ByVal value As Addend2Properties)
            _addend2 = value
        End Set
    End Property

    <Browsable(True),
     TypeConverter(GetType(ConverterGeneric)),
     Editor(GetType(EditorDecimals), GetType(UITypeEditor))>
    Public Property Decimals As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    <Browsable(True),
     PropertyValueDisplayedAs("", "")>
    Public Property Currency As Boolean
        Get
            Return _currency
        End Get
        Set(ByVal value As Boolean)
            _currency = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds this activity's grid section. The category returned by GetSecondaryProperties is the
    ''' parent for Currency, Decimals and both addend subcategories, so it must be obtained first.
    ''' GetFinalProperties is called last.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim addend1Cat As PropertyEnumerator = Nothing
        Dim currectencyProp As PropertyEnumerator
        Dim decimalsEnum As PropertyEnumerator

        addend1Cat = Me.GetSecondaryProperties(propGrid)

        currectencyProp = propGrid.AppendProperty(addend1Cat, 6, "Currency", Me, "Currency", "")
        currectencyProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        currectencyProp.Property.Value.Look = New PropertyCheckboxLook()
        ' Tagged ExerciseSetUpdate, like Decimals and Round, because these settings reshape
        ' existing numbers. The range and distribution entries are tagged ExerciseSetGenerate
        ' instead.
        currectencyProp.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        currectencyProp.Property.Comment = "Determines whether exercises are formatted as currency."

        decimalsEnum = propGrid.AppendProperty(addend1Cat, 8001, "Decimals", Me, "Decimals", "")
        decimalsEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        decimalsEnum.Property.Comment = "Sets the number of decimal places in each number."
        ' The enabled state reflects Currency at the moment the grid is built. This method does
        ' not react to later changes on its own.
        If Me.Currency Then
            propGrid.EnableProperty(decimalsEnum, False)
        End If

        Me.Addend1.GetProperties(propGrid, addend1Cat, "Addend 1")
        Me.Addend2.GetProperties(propGrid, addend1Cat, "Addend 2")

        Me.GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        Me.ElementName = "AdvancedAddition"
        Me.Name = "Advanced Addition"
        ' The active flag is looked up by ElementName, so ElementName must be assigned before this
        ' line.
        Me.IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(Me.ElementName)
        Me.Instructions.Text = My.Resources.InstructionsAddition
        Me.HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Rebuilds the number set from scratch with one group of two empty Numbers per exercise.
    ''' GenerateNumberPairs2 then receives addend 1's range and distribution followed by addend 2's.
    ''' For example, NumberOfExercises of 20 gives 20 groups and 40 Numbers.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Me.NumberSet.Groups.Clear()

        For i As Integer = 0 To Me.NumberOfExercises - 1
            Dim group As New NumberGroup
            Dim number As New Number

            group.Numbers.Add(number)

            ' A new instance is needed here; adding the same object twice would make both slots of
            ' the group one Number.
            number = New Number

            group.Numbers.Add(number)

            Me.NumberSet.Groups.Add(group)
        Next

        Me.DuplicateCount = Me.NumberSet.GenerateNumberPairs2(Me.Addend1.RangeLow, Me.Addend1.RangeHigh, Me.Addend1.Distribution, Me.Addend2.RangeLow, Me.Addend2.RangeHigh, Me.Addend2.Distribution)

        ' This only sets ShowDuplicates to True. A later run with a count of zero does not reset
        ' it.
        If Me.DuplicateCount > 0 Then
            Me.ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Replaces Items with one exercise per group, in group order. Each exercise computes its
    ''' solution right away and stores its position as ExerciseIndex. EditItem later uses that index
    ''' to update the matching answer bank entry.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        For index As Integer = 0 To Me.NumberSet.Groups.Count - 1
            Dim exercise As New AdvancedAdditionExercise(Me.NumberSet.Groups(index))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = index
            Me.Items.Add(exercise)
        Next index
    End Sub

    ''' <summary>
    ''' Assigns decimal places to every number, using one of three modes chosen by Currency and
    ''' Orientation. The decimalArray index comes from Utilities.GetDecimalCounter at each read.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()
        Dim decimalArray() As Integer = Utilities.GetDecimalPlaces(Me.Decimals, 100)
        Dim decPlaces As Integer

        If Me.Currency Then
            For Each group As NumberGroup In Me.NumberSet.Groups
                For Each number As Number In group.Numbers
                    ' Currency mode fixes two places, so an addend 5 is shown with cents. Decimals
                    ' and decimalArray are ignored in this branch.
                    number.DecimalPlaces = 2
                Next
            Next
        Else
            If Me.Orientation = OrientationEnumeration.Vertical Then
                For Each group As NumberGroup In Me.NumberSet.Groups
                    group.VerticalOrientation = True
                    ' In vertical layout the counter is read once per group, so both addends in a
                    ' stack share one decimal count.
                    decPlaces = decimalArray(Utilities.GetDecimalCounter)
                    For Each number As Number In group.Numbers
                        number.DecimalPlaces = decPlaces
                    Next
                Next
            Else
                For Each group As NumberGroup In Me.NumberSet.Groups
                    group.VerticalOrientation = False
                    For Each number As Number In group.Numbers
                        ' In horizontal layout the counter is read once per number, so the two
                        ' addends of one exercise can receive different counts.
                        number.DecimalPlaces = decimalArray(Utilities.GetDecimalCounter)
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets each addend's ModifiedValue according to its own Round flag.
    ''' </summary>
    Public Overrides Sub SetRounding()
        For Each numberGroup As NumberGroup In Me.NumberSet.Groups
            If Me.Addend1.Round Then
                ' Rounding always starts from GeneratedValue, never from the previous
                ' ModifiedValue. This means repeated calls do not compound, and turning Round off
                ' restores the original value. Groups must hold at least two numbers, because
                ' slots 0 and 1 are indexed directly.
                numberGroup.Numbers(0).ModifiedValue = Utilities.RoundToHighestValue(numberGroup.Numbers(0).GeneratedValue)
                numberGroup.Numbers(0).Rounded = True
            Else
                numberGroup.Numbers(0).ModifiedValue = numberGroup.Numbers(0).GeneratedValue
                numberGroup.Numbers(0).Rounded = False
            End If
            If Me.Addend2.Round Then
                numberGroup.Numbers(1).ModifiedValue = Utilities.RoundToHighestValue(numberGroup.Numbers(1).GeneratedValue)
                numberGroup.Numbers(1).Rounded = True
            Else
                numberGroup.Numbers(1).ModifiedValue = numberGroup.Numbers(1).GeneratedValue
                numberGroup.Numbers(1).Rounded = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns on decimal padding for both addends and sets each one's Currency flag before asking it
    ''' to rebuild its formatting. SetFormatting must come after Currency is set, because it reads
    ''' that flag.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        For Each numberGroup As NumberGroup In Me.NumberSet.Groups
            If Me.Currency = False Then
                numberGroup.Numbers(0).DecimalPadding = True
                numberGroup.Numbers(0).Currency = False
                numberGroup.Numbers(0).SetDecimalFormatting()
                numberGroup.Numbers(1).DecimalPadding = True
                numberGroup.Numbers(1).Currency = False
                numberGroup.Numbers(1).SetDecimalFormatting()
            Else
                numberGroup.Numbers(0).DecimalPadding = True
                numberGroup.Numbers(0).Currency = True
                numberGroup.Numbers(0).SetDecimalFormatting()
                ' In currency mode the second addend gets currency formatting only in horizontal
                ' layout. A vertical stack therefore shows currency on the first addend alone.
                If Me.Orientation = OrientationEnumeration.Vertical Then
                    numberGroup.Numbers(1).DecimalPadding = True
                    numberGroup.Numbers(1).Currency = False
                    numberGroup.Numbers(1).SetDecimalFormatting()
                Else
                    numberGroup.Numbers(1).DecimalPadding = True
                    numberGroup.Numbers(1).Currency = True
                    numberGroup.Numbers(1).SetDecimalFormatting()
                End If
            End If
        Next
    End Sub

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        Dim exercise As AdvancedAdditionExercise

        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        ' The loop variable is typed AdvancedAdditionExercise, so every item must be of that type.
        ' CreateExercises keeps this true; any other item would fail the conversion.
        For Each exercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next
        ' The first call closes Exercises and the second closes the activity element. Their order
        ' must match the two opening calls.
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes the same three property sections and base options as WriteElement, but with no
    ''' wrapping element and no exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Me.Addend2, "Addend2")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Restores settings and then rebuilds number groups from the saved Exercises element. A
    ''' Nothing iterator is ignored rather than treated as an error. Only GeneratedValue and
    ''' DecimalPlaces are restored for each number.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Return
        End If
        Dim elementIterator As XPath.XPathNodeIterator
        Dim itemIterator As XPath.XPathNodeIterator

        ' The section names match those used by WriteElement and WriteOptions. The last argument
        ' names the type whose properties are read.
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")
        MyBase.ReadElement(iterator)

        ' Only the first Exercises descendant is used. Its child elements are treated as
        ' exercises.
        elementIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        elementIterator.MoveNext()
        elementIterator = elementIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
        If elementIterator.Count > 0 Then
            Do While elementIterator.MoveNext
                Dim numGroup As New NumberGroup
                Dim num As Number

                ' Each child element of an exercise becomes one Number in that group, in document
                ' order.
                itemIterator = elementIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                Do While itemIterator.MoveNext
                    num = New Number
                    ' The attributes are read by position: the first is the generated value and
                    ' the second is the decimal places. Reordering the attributes in the XML would
                    ' swap or break these fields.
                    itemIterator.Current.MoveToFirstAttribute()
                    ' Parsing uses the invariant culture, so "1234" reads as 1234 in any locale.
                    ' Text with group separators or non-digits makes Parse throw.
                    num.GeneratedValue = Long.Parse(itemIterator.Current.Value(), CultureInfo.InvariantCulture)
                    itemIterator.Current.MoveToNextAttribute()
                    num.DecimalPlaces = Integer.Parse(itemIterator.Current.Value(), CultureInfo.InvariantCulture)
                    numGroup.Numbers.Add(num)
                    ' Returns the navigator from the attribute to its element so the iterator can
                    ' continue with the next sibling.
                    itemIterator.Current.MoveToParent()
                Loop
                Me.NumberSet.Groups.Add(numGroup)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Return
        End If

        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Me.Addend1, "Addend1", "Addend1Properties")
        XmlUtilities.ReadProperties(iterator, Me.Addend2, "Addend2", "Addend2Properties")
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>
    ''' Returns True only when the item is an AdvancedAdditionExercise and its Edit reports a
    ''' change. In that case the answer bank entry at the exercise's index receives the new
    ''' formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As AdvancedAdditionExercise = TryCast(item, AdvancedAdditionExercise)

                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        Me.AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)

                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies only references. NumberSet and both addend settings are therefore
        ' replaced with their own clones, so edits to the copy do not reach the original.
        Dim activity As AdvancedAddition = DirectCast(Me.MemberwiseClone, AdvancedAddition)

        activity.NumberSet = DirectCast(Me.NumberSet.Clone, NumberSet)
        activity.Addend1 = DirectCast(Me.Addend1.Clone, Addend1Properties)
        activity.Addend2 = DirectCast(Me.Addend2.Clone, Addend2Properties)

        ' Lets the base class finish copying its own members on the new instance.
        activity = DirectCast(MyBase.Clone(activity), AdvancedAddition)

        Return activity
    End Function

#End Region

End Class

''' <summary>
''' Settings for the first addend. By default the range is 10 to 99, with normal distribution and no
''' rounding.
''' </summary>
Public Class Addend1Properties
    Implements ICloneable

#Region "Properties"

    Private _rangeHigh As Int64 = 99
    Private _rangeLow As Int64 = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    Private _round As Boolean

    ''' <summary>
    ''' The grid validator limits both range ends to plus or minus 9999999999999999. Nothing here
    ''' checks that RangeLow is at most RangeHigh.
    ''' </summary>
    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)>
    Public Property RangeHigh As Int64
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Int64)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)>
    Public Property RangeLow As Int64
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Int64)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True),
     PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True),
     PropertyValueDisplayedAs("", "")>
    Public Property Round As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' A shallow copy is a full copy here, because every field is an Int64, an enum or a Boolean.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return DirectCast(Me.MemberwiseClone, Addend1Properties)
    End Function

    ''' <summary>
    ''' Appends a subcategory named by the caller under categoryEnum, then adds Range High, Range
    ''' Low, Distribution and Round entries bound to this object's properties.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        Dim rangeText As String
        ' Builds the valid-range text in the user's culture. With en-US formatting it reads
        ' "-9,999,999,999,999,999 to 9,999,999,999,999,999".
        rangeText = (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999999L).ToString("N0", CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. " &
        "Valid values: " & rangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. " &
       "Valid values: " & rangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' Sizes the radio-button entry from its displayed values, which are the two labels from
        ' PropertyValueDisplayedAs, so that each option has its own row.
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        ' Round only needs an update, since SetRounding works from the stored GeneratedValue and
        ' needs no new numbers.
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub


End Class


''' <summary>
''' Settings for the second addend. It mirrors Addend1Properties with the same defaults, validator
''' bounds and grid layout.
''' </summary>
Public Class Addend2Properties
    Implements ICloneable

#Region "Properties"

    Private _rangeHigh As Int64 = 99
    Private _rangeLow As Int64 = 10
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Normal
    Private _round As Boolean

    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)>
    Public Property RangeHigh As Int64
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Int64)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True),
     PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)>
    Public Property RangeLow As Int64
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Int64)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True),
   PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True),
     PropertyValueDisplayedAs("", "")>
    Public Property Round As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' A shallow copy fully duplicates this object, because all of its fields are value types.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return DirectCast(Me.MemberwiseClone, Addend2Properties)
    End Function

    ''' <summary>
    ''' Builds the same four grid entries as Addend1Properties.GetProperties, bound to this object,
    ''' under the subcategory name supplied by the caller.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, subcategoryName As String)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        Dim rangeText As String
        rangeText = (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999999L).ToString("N0", CultureInfo.CurrentCulture)

        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. " &
            "Valid values: " & rangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. " &
            "Valid values: " & rangeText
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook()
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        propEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum.Property.Value.Look = New PropertyCheckboxLook()
        propEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
    End Sub

End Class
