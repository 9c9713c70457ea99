' Builds multiplication exercises in which each exercise is a group of two numbers: the
' multiplicand at index 0 and the multiplier at index 1, each drawn from its own range and
' distribution. GenerateNewData fills NumberSet with empty two-number groups and has NumberSet
' generate their values. SetDecimalPlaces, SetRounding and SetFormatting then set each number's
' decimal places, modified value and display format, and CreateExercises wraps each group as an
' exercise with a computed solution. The Currency flag fixes the multiplicand at two decimal
' places, formats it as currency and disables its Decimals row in the grid. The XML methods
' persist the General, Multiplicand and Multiplier sections before the base properties, and
' WriteElement and ReadElement also carry the exercise numbers.
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' The multiplication activity, which uses the operation settings and workflow of
''' AdvancedOperations.
''' </summary>
Public Class AdvancedMultiplication
    Inherits AdvancedOperations

#Region "New Classes of Properties"

    ''' <summary>
    ''' Settings for the first number of every group. Its range and distribution are the first three
    ''' arguments to GenerateNumberPairs2, and Clone replaces it with a copy of its own.
    ''' </summary>
    Public Property Multiplicand As MultiplicandProperties = New MultiplicandProperties()

    ''' <summary>
    ''' Settings for the second number of every group. Its validator allows only -99,999 to 99,999,
    ''' much narrower than the multiplicand's range.
    ''' </summary>
    Public Property Multiplier As MultiplierProperties = New MultiplierProperties()

#End Region

#Region "Properties"

    ''' <summary>
    ''' When True, the multiplicand gets two decimal places whatever its Decimals setting, and
    ''' currency formatting. The multiplier is never affected.
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Currency As Boolean

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Fills the grid under the category returned by the base: the Currency checkbox first, then
    ''' the Multiplicand and Multiplier subcategories, then the base's final properties. A null grid
    ''' throws before anything is appended.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim categoryOperationsEnum As PropertyEnumerator = Nothing
        Dim propertyEnum As PropertyEnumerator = Nothing

        ' *** Operations
        categoryOperationsEnum = MyBase.GetSecondaryProperties(propGrid)
        propertyEnum = propGrid.AppendProperty(categoryOperationsEnum, 6, "Currency", Me, "Currency", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propertyEnum.Property.Value.Look = New PropertyCheckboxLook()
        ' Currency and the Decimals and Round rows are tagged ExerciseSetUpdate. The range and
        ' distribution rows are tagged ExerciseSetGenerate.
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propertyEnum.Property.Comment = "Determines whether exercises are formatted as currency."

        ' *** Multiplicand
        Multiplicand.GetProperties(propGrid, categoryOperationsEnum, "Multiplicand", Currency)

        ' *** Multiplier
        Multiplier.GetProperties(propGrid, categoryOperationsEnum, "Multiplier")

        ' *** General Properties
        MyBase.GetFinalProperties(propGrid)

    End Sub

#Region "Initialize Activity"

    ''' <summary>
    ''' ElementName must be set before the is-active lookup below, because that lookup is keyed by
    ''' it. ElementName is also the XML element name that WriteElement writes.
    ''' </summary>
    Public Sub New()

        ' *** Element Name
        ElementName = "AdvancedMultiplication"
        Name = "Advanced Multiplication"

        ' *** Is Active
        IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)

        ' *** Activity Instructions
        Instructions.Text = My.Resources.InstructionsMultiplication

        ' ** Activity Enforces Answer Bank
        HasAnswerBank = True

    End Sub

#End Region

#Region "Activity Specific Procedures"

    ''' <summary>
    ''' Rebuilds every group from scratch. For example, NumberOfExercises = 10 gives 10 groups of
    ''' two empty numbers, which GenerateNumberPairs2 then fills. A zero or negative count leaves
    ''' NumberSet empty.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        ' *** Clear
        NumberSet.Groups.Clear()

        ' *** Declare Variables
        Dim i As Integer
        Dim number As MyMath.Number
        Dim group As MyMath.NumberGroup

        ' *** Add Groups/Items
        For i = 0 To NumberOfExercises - 1

            ' *** Add Group
            group = New MyMath.NumberGroup()

            ' *** Add Number in Group
            number = New MyMath.Number()
            ' The first number added becomes index 0, which every later step treats as the
            ' multiplicand.
            group.Numbers.Add(number)

            ' *** Add Number in Group
            number = New MyMath.Number()
            ' The second number becomes index 1, the multiplier.
            group.Numbers.Add(number)

            ' *** Add Group to MyMath NumberSet
            NumberSet.Groups.Add(group)

        Next

        ' *** Set Duplicate Count
        DuplicateCount = NumberSet.GenerateNumberPairs2(Multiplicand.RangeLow, Multiplicand.RangeHigh, Multiplicand.Distribution, Multiplier.RangeLow, Multiplier.RangeHigh, Multiplier.Distribution)

        ' Determine if Duplicate Count > 0 and... 
        ' ...show Duplicates is also true
        If DuplicateCount > 0 Then
            ' ShowDuplicates is only ever raised here. A later run with no duplicates leaves it at
            ' whatever value it already held.
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' Replaces Items with one exercise per group, in group order. ExerciseIndex equals the group's
    ''' position, and EditItem uses that index as the answer-bank slot. Solutions are calculated
    ''' from the groups' current state, so the processing steps should already have run.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        ' *** Clear Items
        Items.Clear()

        ' *** Declare Variables
        Dim i As Integer
        Dim exercise As AdvancedOperationsExercise

        ' *** Add Exercises / Iterate Groups
        For i = 0 To NumberSet.Groups.Count - 1

            ' *** Create New Item Sub Type
            exercise = CreateExercise(NumberSet.Groups.Item(i))

            ' *** Calculate Solution
            exercise.CalculateSolution()

            ' *** Set Exercise Index
            exercise.ExerciseIndex = i

            ' *** Add Item to Items
            Items.Add(exercise)

        Next

    End Sub

    ''' <summary>
    ''' The exercise that shows one group; an activity with an exercise of its own overrides it.
    ''' </summary>
    Protected Overridable Function CreateExercise(ByVal numberGroup As NumberGroup) As AdvancedOperationsExercise
        Return New AdvancedMultiplicationExercise(numberGroup)
    End Function

#End Region

#Region "MyMath Processing Steps"

    ''' <summary>
    ''' Builds one array of decimal places per operand from its Decimals text, passing 100 as the
    ''' second argument. Each number then takes the entry at Utilities.GetDecimalCounter.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()

        'Guard clause... none required.

        ' *** Get Decimal Places
        Dim multiplicandDecimalPlaces() As Integer = Utilities.GetDecimalPlaces(Multiplicand.Decimals, 100)
        Dim multiplierDecimalPlaces() As Integer = Utilities.GetDecimalPlaces(Multiplier.Decimals, 100)

        ' *** Iterate Number Set
        For Each numberGroup As NumberGroup In NumberSet.Groups

            ' *** Assign Left (Multiplicand) Number Decimal Places
            If Currency = False Then
                numberGroup.Numbers.Item(0).DecimalPlaces = multiplicandDecimalPlaces(Utilities.GetDecimalCounter)
            Else
                ' Under Currency, the multiplicand's Decimals setting is ignored. This is why its
                ' grid row is disabled in that case.
                numberGroup.Numbers.Item(0).DecimalPlaces = 2
            End If

            ' *** Assign Right (Multiplier) Number Decimal Places
            numberGroup.Numbers.Item(1).DecimalPlaces = multiplierDecimalPlaces(Utilities.GetDecimalCounter)

        Next

    End Sub

    ''' <summary>
    ''' Both branches always reassign ModifiedValue from GeneratedValue, so calling this again does
    ''' not round an already rounded value. Rounded records which branch was taken for each number.
    ''' </summary>
    Public Overrides Sub SetRounding()

        ' *** Iterate Number Set
        For Each numberGroup As NumberGroup In NumberSet.Groups

            ' *** Round Left (Multiplicand) Number
            If Multiplicand.Round Then
                numberGroup.Numbers.Item(0).ModifiedValue = Utilities.RoundToHighestValue(numberGroup.Numbers.Item(0).GeneratedValue)
                numberGroup.Numbers.Item(0).Rounded = True
            Else
                numberGroup.Numbers.Item(0).ModifiedValue = numberGroup.Numbers.Item(0).GeneratedValue
                numberGroup.Numbers.Item(0).Rounded = False
            End If

            ' *** Round Right (Multiplier) Number
            If Multiplier.Round Then
                numberGroup.Numbers.Item(1).ModifiedValue = Utilities.RoundToHighestValue(numberGroup.Numbers.Item(1).GeneratedValue)
                numberGroup.Numbers.Item(1).Rounded = True
            Else
                numberGroup.Numbers.Item(1).ModifiedValue = numberGroup.Numbers.Item(1).GeneratedValue
                numberGroup.Numbers.Item(1).Rounded = False
            End If

        Next

    End Sub

    ''' <summary>
    ''' Both numbers always get decimal padding, and only the multiplicand can be marked as
    ''' currency. The flags are assigned before SetDecimalFormatting in every branch, because that
    ''' call formats the number using them.
    ''' </summary>
    Public Overrides Sub SetFormatting()

        ' *** Iterate Number Set
        For Each numberGroup As NumberGroup In NumberSet.Groups

            ' *** Set Decimal Formatting (dependent on decimals and rounding previously setup)

            ' *** Left Number
            If Currency = False Then
                numberGroup.Numbers.Item(0).DecimalPadding = True
                numberGroup.Numbers.Item(0).Currency = False
                numberGroup.Numbers.Item(0).SetDecimalFormatting()
            Else
                numberGroup.Numbers.Item(0).DecimalPadding = True
                numberGroup.Numbers.Item(0).Currency = True
                numberGroup.Numbers.Item(0).SetDecimalFormatting()
            End If

            ' *** Right Number
            numberGroup.Numbers.Item(1).DecimalPadding = True
            numberGroup.Numbers.Item(1).Currency = False
            numberGroup.Numbers.Item(1).SetDecimalFormatting()

        Next

    End Sub

#End Region

#Region "XML I/O"

    ''' <summary>
    ''' Writes one element named ElementName in the namespace, containing in order: this activity's
    ''' properties under General, the Multiplicand and Multiplier sections, the base element, and an
    ''' Exercises wrapper. ReadElement expects these same section names. A null writer throws.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' *** Write Activity Specific Element
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        ' *** Write General Properties XML
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' *** Write Multiplicand Properties XML
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")

        ' *** Write Multiplier Properties XML
        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")

        ' *** Write Advanced Operations Properties XML (Parent Class)
        writer = MyBase.WriteElement(writer)

        ' *** Write Exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        ' *** Assign Each Item to Exercise.WriteXML
        ' *** Cast Item
        Dim exercise As Items.Exercise
        ' Each element of Items is converted to Items.Exercise by the typed loop variable, so
        ' Items must hold only exercises when this runs.
        For Each exercise In Items
            writer = exercise.WriteXml(writer)
        Next

        ' *** Write End Exercise
        writer.WriteEndElement()

        ' *** End this Element
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes the same three sections and base options as WriteElement, but with no enclosing
    ''' element and no exercises. ReadOptions reads them back.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        ' *** Write General Properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' *** Write Multiplicand Properties XML
        XmlUtilities.WriteProperties(writer, Multiplicand, "Multiplicand")

        ' *** Write Multiplier Properties XML
        XmlUtilities.WriteProperties(writer, Multiplier, "Multiplier")

        ' *** Write Advanced Operations Properties XML (Parent Class)
        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' A null iterator returns without changing anything. The three sections are read with the type
    ''' names MyProperties, MultiplicandProperties and MultiplierProperties. Loaded groups are
    ''' appended to NumberSet without clearing it first, and Items is not touched, so exercises come
    ''' from a later CreateExercises over these groups.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then
            Exit Sub
        End If

        ' *** Read General Properties XML
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

        ' *** Read Multiplicand Properties XML
        XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand", "MultiplicandProperties")

        ' *** Read Multiplier Properties XML
        XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier", "MultiplierProperties")

        ' *** Read Advanced Operations Properties XML (Parent Class)
        MyBase.ReadElement(iterator)

        '// Read Exercises
        ' *** Select Node Descendants "Exercises"
        Dim iteratorItems As XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)

        ' Moves onto the first matching Exercises element. Its child elements are the saved
        ' exercises.
        iteratorItems.MoveNext()

        ' *** Select Children Element Types / Exercise Nodes
        iteratorItems = iteratorItems.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        ' *** Move Iterator Next
        If iteratorItems.Count > 0 Then
            While iteratorItems.MoveNext

                ' *** Create Exercise
                Dim numberGroup As New MyMath.NumberGroup()

                ' *** Select "Number" Child Nodes
                Dim iterator2 As XPath.XPathNodeIterator = iteratorItems.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

                ' *** Iterate Nodes
                While iterator2.MoveNext

                    ' *** Create Number
                    Dim number As New MyMath.Number

                    ' *** Assign Generated Value from Node
                    iterator2.Current.MoveToFirstAttribute()
                    ' The first attribute must be the generated value, as a whole number in
                    ' invariant culture. A non-integer text throws FormatException.
                    number.GeneratedValue = Long.Parse(iterator2.Current.Value, CultureInfo.InvariantCulture)

                    ' *** Assign Decimal Places from Node
                    iterator2.Current.MoveToNextAttribute()
                    ' The second attribute must be the decimal places, so the attribute order in
                    ' the file matters.
                    number.DecimalPlaces = Integer.Parse(iterator2.Current.Value, CultureInfo.InvariantCulture)

                    ' *** Add Number to Item.NumberSet.NumberGroup.Numbers
                    numberGroup.Numbers.Add(number)

                    ' *** Move Parent
                    iterator2.Current.MoveToParent()

                End While

                ' *** Add Group to Number Set
                Me.NumberSet.Groups.Add(numberGroup)

            End While

        End If

    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions: the settings sections and base options only, with no exercises. A null
    ''' iterator is ignored.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)

        If iterator Is Nothing Then
            Exit Sub
        End If

        ' *** Read General Properties XML
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

        ' *** Read Multiplicand Properties XML
        XmlUtilities.ReadProperties(iterator, Multiplicand, "Multiplicand", "MultiplicandProperties")

        ' *** Read Multiplier Properties XML
        XmlUtilities.ReadProperties(iterator, Multiplier, "Multiplier", "MultiplierProperties")

        ' *** Read Advanced Operations Properties XML (Parent Class)
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns True only when the item is an AdvancedOperationsExercise and its Edit call returns
    ''' True. A null item, another type or an unconfirmed edit all return False with the answer bank
    ''' unchanged.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        ' *** If Item is Nothing, Exit Function
        If item Is Nothing Then Return False

        ' *** Verify Item Type
        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then

            ' *** Try To Cast Item to AdvancedOperationsExercise
            Dim exercise As AdvancedOperationsExercise = TryCast(item, AdvancedOperationsExercise)

            ' *** Verify exercise is AdvancedOperationsExercise And...
            If exercise IsNot Nothing Then

                ' *** ...Call Edit Item on the exercise
                If exercise.Edit = True Then

                    ' *** Modify Answer Bank
                    AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.NumberGroup.Solution.FormattedValue)

                    ' *** Return True
                    Return True

                End If

            End If

        End If

        ' *** Default Return is False
        Return False

    End Function

#End Region

    ''' <summary>
    ''' MemberwiseClone alone would leave the copy sharing NumberSet and both settings objects with
    ''' this one. Those three are therefore replaced with their own clones after the base helper has
    ''' run.
    ''' </summary>
    Public Overrides Function Clone() As Object

        ' *** First Clone Entire Object
        Dim clonedActivity As AdvancedMultiplication = MyBase.MemberwiseClone

        ' *** Call Helper Clone Method to Actually Clone Object
        clonedActivity = MyBase.Clone(clonedActivity)

        ' *** Next, Clone Other Member Variables (NumberSet, Multiplicand, Multiplier, etc.)
        clonedActivity.NumberSet = DirectCast(NumberSet.Clone, MyMath.NumberSet)

        ' *** Multiplicand
        clonedActivity.Multiplicand = DirectCast(Multiplicand.Clone, MultiplicandProperties)

        ' *** Multiplier
        clonedActivity.Multiplier = DirectCast(Multiplier.Clone, MultiplierProperties)

        ' *** Return Entire Cloned Object
        Return clonedActivity

    End Function

#End Region

End Class

''' <summary>
''' Settings for the multiplicand: its range, distribution, decimals and rounding. They are shown in
''' the property grid and written and read by XmlUtilities under the Multiplicand section.
''' </summary>
Public Class MultiplicandProperties
    Implements ICloneable

#Region "Methods"

    ''' <summary>
    ''' Every property is a value type or a String, so the memberwise copy shares no mutable state
    ''' with the original.
    ''' </summary>
    Public Function Clone() Implements ICloneable.Clone

        Return MyBase.MemberwiseClone()

    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' Validator bounds are -9,999,999,999,999 to 9,999,999,999,999. The defaults of 10 to 99
    ''' produce two-digit numbers.
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999, 9999999999999)>
    Public Property RangeHigh As Long = 99

    <ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999, 9999999999999)>
    Public Property RangeLow As Long = 10

    <ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

    <ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor))>
    Public Property Decimals As String = 0

    <ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Round As Boolean

#End Region

#Region "Methods"

    ''' <summary>
    ''' Adds a subcategory named by the caller under categoryEnum, holding the range, distribution,
    ''' decimals and rounding rows bound to this object. When isCurrency is True the Decimals row is
    ''' disabled, because SetDecimalPlaces ignores it in that case.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String, ByVal isCurrency As Boolean)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propertyEnum As PropertyEnumerator = Nothing

        ' *** Append SubCategory
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' *** Build Property Valid Values Text
        Dim validValues As String = (-9999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & 9999999999999L.ToString("N0", CultureInfo.CurrentCulture)

        ' *** Append "Range High" Property
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propertyEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' *** Append "Range Low" Property
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propertyEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' *** Append "Distribution" Property
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' Sets the row height to one line per displayed choice, so each radio button gets its own
        ' line.
        propertyEnum.Property.HeightMultiplier = propertyEnum.Property.Value.GetDisplayedValues.Length
        propertyEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' *** Append "Decimals" Property
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 8003, "Decimals", Me, "Decimals", "")
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propertyEnum.Property.Comment = "Sets the number of decimal places in each number."
        If isCurrency = True Then
            propGrid.EnableProperty(propertyEnum, False)
        End If

        ' *** Append "Round" Parameter
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propertyEnum.Property.Value.Look = New PropertyCheckboxLook()
        propertyEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

#End Region

End Class

''' <summary>
''' Settings for the multiplier, with the same members as MultiplicandProperties but a validator
''' range of only -99,999 to 99,999. Its GetProperties takes no currency flag, so its Decimals row
''' is never disabled.
''' </summary>
Public Class MultiplierProperties
    Implements ICloneable

#Region "Methods"

    Public Function Clone() Implements ICloneable.Clone

        ' As for the multiplicand, only value types and a String are copied, so the clone is
        ' independent of the original.
        Return MyBase.MemberwiseClone()

    End Function

#End Region

#Region "Properties"

    <ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99999L, 99999L)>
    Public Property RangeHigh As Long = 99

    <ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99999L, 99999L)>
    Public Property RangeLow As Long = 10

    <ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

    <ComponentModel.Browsable(True)>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(Drawing.Design.UITypeEditor))>
    Public Property Decimals As String = 0

    <ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Round As Boolean

#End Region

#Region "Methods"

    Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim propertyEnum As PropertyEnumerator = Nothing

        ' *** Append SubCategory
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' *** Build Property Valid Values Text
        Dim validValues As String = (-99999).ToString("N0", CultureInfo.CurrentCulture) & " to " & 99999.ToString("N0", CultureInfo.CurrentCulture)

        ' *** Append "Range High" Property
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        propertyEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validValues
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' *** Append "Range Low" Property
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        propertyEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validValues
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' *** Append "Distribution" Property
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propertyEnum.Property.Value.Look = New PropertyRadioButtonLook()
        ' Sized like the multiplicand's radio row, with one line per displayed distribution
        ' choice.
        propertyEnum.Property.HeightMultiplier = propertyEnum.Property.Value.GetDisplayedValues.Length
        propertyEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' *** Append "Decimals" Property
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Decimals", Me, "Decimals", "")
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propertyEnum.Property.Comment = "Sets the number of decimal places in each number."

        ' *** Append "Round" Parameter
        propertyEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        propertyEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propertyEnum.Property.Value.Look = New PropertyCheckboxLook()
        propertyEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propertyEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

#End Region

End Class
