' Defines a subtraction exercise set and two option holders for the ranges of its minuend and its
' subtrahend. MinuendProperties and SubtrahendProperties each hold a value range, a distribution
' and a rounding flag. Each adds itself to the property grid, and each is copied and serialized
' alongside the set. The number data passes through several steps: GenerateNewData builds
' two-number groups and fills them through GenerateNumberPairs, and SetRounding derives each
' ModifiedValue from its GeneratedValue. SetDecimalPlaces, which reads ModifiedValue, and
' SetFormatting shape how the numbers display, and CreateExercises wraps each group as an
' exercise. Options and generated numbers are written to XML and read back from it.
Imports System.Globalization
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Items

''' <summary>
''' Holds the minuend options. Every member is a Long, an enum or a Boolean, so the MemberwiseClone
''' in Clone already yields a copy that shares no state with the original.
''' </summary>
Public Class MinuendProperties : Implements ICloneable

#Region "Properties"

    ''' <summary>
    ''' The validator limits entries to the same span that GetProperties shows in the grid comment.
    ''' The defaults give a starting range of 10 to 99.
    ''' </summary>
    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)> _
    Public Property RangeHigh() As Long = 99

    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)> _
    Public Property RangeLow() As Long = 10

    ''' <summary>
    ''' The two displayed labels match the enum's Normal and Balanced values, and GetProperties uses
    ''' this label count to set the row height of the radio buttons.
    ''' </summary>
    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

    ''' <summary>
    ''' When set, GenerateNumberPairs checks differences against the rounded minuend, and
    ''' SetRounding stores the rounded value in ModifiedValue.
    ''' </summary>
    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean

#End Region

#Region "Methods"

    Public Function Clone() As Object Implements System.ICloneable.Clone

        'Create shallow copy
        Return CType(MemberwiseClone(), MinuendProperties)

    End Function

    ''' <summary>
    ''' Adds a named subcategory under categoryEnum and appends the four options, bound to this
    ''' instance by property name, so grid edits write straight into these properties. Range and
    ''' distribution are tagged ExerciseSetGenerate, while Round is tagged ExerciseSetUpdate.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, _
                              ByVal subcategoryName As String)

        ' Fails before anything is added to the grid, so a null grid leaves no half-built
        ' subcategory.
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim pEnum As PropertyEnumerator = Nothing
        Dim tempString As String

        'Add subcategory
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Builds the valid-range text from the validator limits with the current culture's group
        ' separators. Under an English culture it reads -9,999,999,999,999,999 to
        ' 9,999,999,999,999,999.
        tempString = (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999999L).ToString("N0", CultureInfo.CurrentCulture)

        pEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        pEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & tempString
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        pEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & tempString
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' The height follows the number of displayed values, which is two here, so both radio
        ' options get a row.
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pEnum.Property.Value.Look = New PropertyCheckboxLook
        pEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

#End Region

End Class
''' <summary>
''' Has the same members, defaults and grid layout as MinuendProperties. ReadElement and ReadOptions
''' look it up under the SubtrahendProperties name.
''' </summary>
Public Class SubtrahendProperties : Implements ICloneable

#Region "Properties"

    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)> _
    Public Property RangeHigh() As Long = 99

    <System.ComponentModel.Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)> _
    Public Property RangeLow() As Long = 10

    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration = Enumerations.DistributionEnumeration.Normal

    ''' <summary>
    ''' Of the methods here, only SetRounding reads this flag. GenerateNumberPairs compares
    ''' differences against subtrahends that are not rounded.
    ''' </summary>
    <System.ComponentModel.Browsable(True), PropertyValueDisplayedAs("", "")> _
    Public Property Round() As Boolean

#End Region

#Region "Methods"

    Public Function Clone() As Object Implements System.ICloneable.Clone

        'Create shallow copy
        Return CType(MemberwiseClone(), SubtrahendProperties)

    End Function

    ''' <summary>
    ''' Builds the subtrahend subcategory the same way MinuendProperties does, binding to this
    ''' instance by property name.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, _
                              ByVal subcategoryName As String)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim pEnum As PropertyEnumerator = Nothing
        Dim tempString As String

        'Add subcategory
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

        ' Shows the same culture-formatted limits as the validator attributes above.
        tempString = (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) & " to " & (9999999999999999L).ToString("N0", CultureInfo.CurrentCulture)

        pEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        pEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & tempString
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        pEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & tempString
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pEnum = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pEnum.Property.Value.Look = New PropertyCheckboxLook
        pEnum.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        pEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

    End Sub

#End Region

End Class
''' <summary>
''' Represents an Advanced Subtraction exercise set.
''' </summary>
Public Class AdvancedSubtraction : Inherits AdvancedOperations

#Region "Fields"

    ''' <summary>
    ''' Each set owns its own option objects. Clone replaces them with copies, so a cloned set can
    ''' be edited without touching the original.
    ''' </summary>
    Public Property Minuend() As MinuendProperties = New MinuendProperties
    Public Property Subtrahend() As SubtrahendProperties = New SubtrahendProperties

    ''' <summary>
    ''' Stored as text and turned into decimal-place choices by Utilities.GetDecimalPlaces in
    ''' SetDecimalPlaces. It is not consulted when Currency is on.
    ''' </summary>
    <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
    System.ComponentModel.Editor(GetType(Properties.Editors.EditorDecimals), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.Browsable(True)> _
    Public Property Decimals() As String = CStr(0)

    ''' <summary>
    ''' Forces two decimal places on every number and turns on currency formatting. For this reason
    ''' GetProperties disables the Decimals entry while this flag is set.
    ''' </summary>
    <PropertyValueDisplayedAs("", ""), System.ComponentModel.Browsable(True)> _
    Public Property Currency() As Boolean

    ''' <summary>
    ''' When False, GenerateNumberPairs narrows the minuend range and retries draws, and horizontal
    ''' SetDecimalPlaces retries subtrahend decimals, each aiming at a difference of zero or more.
    ''' </summary>
    <PropertyValueDisplayedAs("", ""), System.ComponentModel.Browsable(True)> _
    Public Property AllowNegativeDifferences() As Boolean

#End Region

#Region "Methods"

    ''' <summary>
    ''' Appends the set-specific options to the secondary category returned by the base class, then
    ''' the minuend and subtrahend subcategories, and last the base class's closing categories.
    ''' Decimals starts out disabled only if Currency is already on when the grid is built.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnum As PropertyEnumerator = Nothing
        Dim tempEnum As PropertyEnumerator = Nothing

        propEnum = GetSecondaryProperties(propGrid)

        'Add properties in specific order
        tempEnum = propGrid.AppendProperty(propEnum, 6, "Currency", Me, "Currency", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        tempEnum.Property.Value.Look = New PropertyCheckboxLook
        tempEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        tempEnum.Property.Comment = "Determines whether exercises are formatted as currency."

        tempEnum = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, "Decimals", "")
        tempEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        tempEnum.Property.Comment = "Sets the number of decimal places in each number."
        If Currency Then propGrid.EnableProperty(tempEnum, False)

        tempEnum = propGrid.AppendProperty(propEnum, 2, "Allow Negative Differences", Me, "AllowNegativeDifferences", "")
        tempEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        tempEnum.Property.Value.Look = New PropertyCheckboxLook
        tempEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        tempEnum.Property.Comment = "Determines whether negative differences are allowed. If unchecked and the " & _
            "selected number ranges do not support non-negative solutions, the range for the minuend will be " & _
            "adjusted to prevent negative differences."

        'Add calculation category
        Minuend.GetProperties(propGrid, propEnum, "Minuend")

        Subtrahend.GetProperties(propGrid, propEnum, "Subtrahend")

        'Add final categories
        GetFinalProperties(propGrid)

    End Sub

#End Region

#Region "Constructors"

    ''' <summary>
    ''' ElementName is set before its first use because it names the XML element and is the key used
    ''' to look up whether this activity is active.
    ''' </summary>
    Public Sub New()

        ElementName = "AdvancedSubtraction"
        Name = "Advanced Subtraction"

        IsActiveActivity = FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsSubtraction
        HasAnswerBank = True

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Rebuilds the number set with one group per exercise. Each group holds exactly two Number
    ''' objects: index 0 is the minuend and index 1 is the subtrahend, and every other method here
    ''' relies on that layout. With NumberOfExercises at zero the set stays empty. Values are
    ''' assigned afterwards by GenerateNumberPairs.
    ''' </summary>
    Public Overloads Overrides Sub GenerateNewData()

        'Remove existing numbers
        NumberSet.Groups.Clear()

        'Create new number group objects
        Dim oNumberGroup As NumberGroup = Nothing
        Dim oNumber As Number = Nothing
        Dim i As Integer

        For i = 0 To NumberOfExercises - 1

            'Create number group
            oNumberGroup = New NumberGroup

            'Set the value of the minuend
            oNumber = New Number
            oNumberGroup.Numbers.Add(oNumber)

            'Set the value of the subtrahend
            oNumber = New Number
            oNumberGroup.Numbers.Add(oNumber)

            'Add new group to the group collection
            NumberSet.Groups.Add(oNumberGroup)

        Next

        GenerateNumberPairs()

    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Fills each group's two numbers with random values from the option ranges. It makes up to
    ''' 1001 attempts per group to avoid repeating an earlier group. A group still duplicated after
    ''' the last attempt is counted in DuplicateCount, and any such count sets ShowDuplicates.
    ''' </summary>
    Private Sub GenerateNumberPairs()

        'Get the values for the minuend and subtrahend
        Dim minuendRangeLow As Long = Minuend.RangeLow
        Dim subtrahendRangeLow As Long = Subtrahend.RangeLow
        Dim minuendRangeHigh As Long = Minuend.RangeHigh
        Dim subtrahendRangeHigh As Long = Subtrahend.RangeHigh
        Dim minuendDistribution As DistributionEnumeration = Minuend.Distribution
        Dim subtrahendDistribution As DistributionEnumeration = Subtrahend.Distribution

        'Set the duplicate count to zero
        DuplicateCount = 0

        'Get the minimum values
        minuendRangeLow = NumberSet.CheckMinValue(minuendRangeLow, minuendRangeHigh)
        ' CheckMinValue receives both bounds, and its result replaces the low bound used from here
        ' on.
        subtrahendRangeLow = NumberSet.CheckMinValue(subtrahendRangeLow, subtrahendRangeHigh)

        'Adjust minuend range if necessary
        If AllowNegativeDifferences = False Then
            ' When negative differences are not allowed, a minuend low below the subtrahend low is
            ' raised to match it, and the high is lifted too if needed. Example: minuend 10–20
            ' with subtrahend 30–40 becomes minuend 30–30, so every minuend is 30 and only a
            ' subtrahend of 30 gives a non-negative difference.
            If minuendRangeLow < subtrahendRangeLow Then
                minuendRangeLow = subtrahendRangeLow
                If minuendRangeHigh < minuendRangeLow Then minuendRangeHigh = minuendRangeLow
            End If
        End If

        Dim oNumberGroup As NumberGroup
        Dim minuendNumber As Number
        Dim subtrahendNumber As Number
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim adjustedValue As Long
        Dim minuendDigitRanges As TCollection(Of DigitRange)
        Dim subtrahendDigitRanges As TCollection(Of DigitRange)
        Dim boolDupe As Boolean

        'Get the digit ranges
        minuendDigitRanges = Utilities.SetRanges(minuendRangeLow, minuendRangeHigh)
        ' Digit ranges are computed once from the final bounds and reused for every draw below.
        subtrahendDigitRanges = Utilities.SetRanges(subtrahendRangeLow, subtrahendRangeHigh)

        For Each oNumberGroup In NumberSet.Groups

            'Get the minuend and subtrahend
            minuendNumber = oNumberGroup.Numbers.Item(0)
            ' Relies on the two-number layout built in GenerateNewData.
            subtrahendNumber = oNumberGroup.Numbers.Item(1)

            ' Allows up to 1001 attempts per group and exits early as soon as the pair is not a
            ' duplicate.
            For j = 0 To 1000

                'Get random numbers
                If AllowNegativeDifferences = False Then

                    ' Makes up to 101 pair draws, looking for a minuend (rounded when
                    ' Minuend.Round is set) that is at least the subtrahend. If the last draw
                    ' still fails, the subtrahend is set equal to the rounded minuend, giving
                    ' zero. For example, a minuend of 289 rounded to 200 against a drawn
                    ' subtrahend of 250 ends with a subtrahend of 200.
                    For k = 0 To 100

                        'Get a random minuend
                        minuendNumber.GeneratedValue = Utilities.GetRandomLong(minuendRangeLow, minuendRangeHigh, minuendDistribution, minuendDigitRanges)

                        'Round the minuend if requested
                        If Minuend.Round = True Then
                            ' Only the comparison uses the rounded value. GeneratedValue keeps the
                            ' raw draw, and SetRounding later recomputes ModifiedValue from it.
                            adjustedValue = Utilities.RoundToHighestValue(minuendNumber.GeneratedValue)
                        Else
                            adjustedValue = minuendNumber.GeneratedValue
                        End If

                        'Get a random subtrahend
                        subtrahendNumber.GeneratedValue = Utilities.GetRandomLong(subtrahendRangeLow, subtrahendRangeHigh, subtrahendDistribution, subtrahendDigitRanges)

                        'If the difference is not negative, exit; otherwise get a new minuend and subtrahend
                        If adjustedValue - subtrahendNumber.GeneratedValue >= 0 Then
                            Exit For
                        Else

                            'Create a non-negative difference
                            If k = 100 Then subtrahendNumber.GeneratedValue = adjustedValue

                        End If

                    Next

                Else

                    'Get random numbers
                    minuendNumber.GeneratedValue = Utilities.GetRandomLong(minuendRangeLow, minuendRangeHigh, minuendDistribution, minuendDigitRanges)
                    ' With negative differences allowed, each number gets one independent draw and
                    ' no comparison is made.
                    subtrahendNumber.GeneratedValue = Utilities.GetRandomLong(subtrahendRangeLow, subtrahendRangeHigh, subtrahendDistribution, subtrahendDigitRanges)

                End If

                'Check for duplicates
                boolDupe = NumberSet.CheckForDuplicates(i, oNumberGroup)

                'If a duplicate exists, get a new value
                If boolDupe = True Then

                    ' A duplicate on the final attempt keeps that last pair anyway and adds one to
                    ' the count.
                    If j = 1000 Then DuplicateCount += 1

                Else

                    'Exit if no matches were found
                    Exit For

                End If

            Next

            ' i tracks the position of the current group and is passed to CheckForDuplicates
            ' above.
            i += 1

        Next

        'Set the show duplicates flag
        If DuplicateCount > 0 Then ShowDuplicates = True

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Replaces Items with one exercise per number group, in group order. ExerciseIndex matches the
    ''' group's position, and EditItem uses it later to update the matching answer-bank entry.
    ''' </summary>
    Public Overloads Overrides Sub CreateExercises()

        'Remove any existing exercises
        Me.Items.Clear()

        Dim i As Integer
        Dim oExercise As AdvancedSubtractionExercise

        'Create exercises from available number groups
        For i = 0 To NumberSet.Groups.Count - 1

            'Create exercise object
            oExercise = New AdvancedSubtractionExercise(NumberSet.Groups(i))
            ' The solution is computed when the exercise is created, from the group's numbers as
            ' they stand at that moment.
            oExercise.CalculateSolution()
            oExercise.ExerciseIndex = i

            'Add exercise to the collection
            Me.Items.Add(oExercise)

        Next

    End Sub
    ''' <summary>
    ''' Assigns decimal places from the Decimals setting. With Currency on, every number gets 2
    ''' places. Otherwise, vertical layout draws one value per group and gives it to both numbers,
    ''' while horizontal layout draws separately for each number.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()

        'Get the decimal ranges
        Dim decimalRanges() As Integer = Utilities.GetDecimalPlaces(Decimals, 100)
        Dim oExercise As NumberGroup
        Dim nums As Integer
        Dim dec As Integer

        'Check if the exercises should be formatted as currency
        If Currency Then

            For Each oExercise In NumberSet.Groups

                'Set the number format to currency
                For Each num As Number In oExercise.Numbers

                    'Set number decimal places
                    num.DecimalPlaces = 2

                Next
            Next

        Else

            'Set the minuend and subtrahend decimal places
            If Orientation = OrientationEnumeration.Vertical Then

                For Each oExercise In NumberSet.Groups

                    'Set vertical orientation
                    oExercise.VerticalOrientation = True

                    'Get the decimal places for the group
                    dec = decimalRanges(Utilities.GetDecimalCounter)

                    For Each num As Number In oExercise.Numbers

                        'Set number decimal places
                        num.DecimalPlaces = dec

                    Next
                Next

            Else

                For Each oExercise In NumberSet.Groups

                    'Set horizontal orientation
                    oExercise.VerticalOrientation = False
                    ' The minuend is drawn first because the subtrahend check below compares
                    ' against it.
                    oExercise.Numbers(0).DecimalPlaces = decimalRanges(Utilities.GetDecimalCounter)

                    If AllowNegativeDifferences = False Then

                        'Set the subtrahend decimal place
                        Dim decimalAdjustment As Decimal = CType(Math.Pow(0.1, CType(oExercise.Numbers(0).DecimalPlaces, Double)), Decimal)
                        Dim adjustedMinuend As Decimal = Decimal.Multiply(oExercise.Numbers(0).ModifiedValue, decimalAdjustment)
                        Dim adjustedSubtrahend As Decimal

                        ' Redraws the subtrahend's places until its scaled value does not exceed
                        ' the minuend's, and stops after 50 draws in any case. Example: a minuend
                        ' of 2.50 against a subtrahend of 120 at 0 places fails because 120 is
                        ' greater than 2.50. A draw of 2 places gives 1.20 and ends the loop. If
                        ' the 50th draw also fails, its value is kept.
                        nums = 0
                        Do
                            oExercise.Numbers(1).DecimalPlaces = decimalRanges(Utilities.GetDecimalCounter)
                            decimalAdjustment = CType(Math.Pow(0.1, CType(oExercise.Numbers(1).DecimalPlaces, Double)), Decimal)
                            adjustedSubtrahend = Decimal.Multiply(oExercise.Numbers(1).ModifiedValue, decimalAdjustment)

                            nums += 1
                            If nums = 50 Then
                                Exit Do
                            End If
                        Loop While adjustedSubtrahend > adjustedMinuend
                    Else
                        ' With negative differences allowed, one draw for the subtrahend is
                        ' enough.
                        oExercise.Numbers(1).DecimalPlaces = decimalRanges(Utilities.GetDecimalCounter)
                    End If

                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Derives ModifiedValue from GeneratedValue for both numbers, rounding only the number whose
    ''' Round option is on, and records the choice in Rounded. Because it always starts from
    ''' GeneratedValue, turning Round off restores the raw value.
    ''' </summary>
    Public Overrides Sub SetRounding()

        For Each groups As NumberGroup In Me.NumberSet.Groups
            'Round the minuend and subtrahend
            If Minuend.Round Then
                groups.Numbers(0).ModifiedValue = Utilities.RoundToHighestValue(groups.Numbers(0).GeneratedValue)
                groups.Numbers(0).Rounded = True
            Else
                groups.Numbers(0).ModifiedValue = groups.Numbers(0).GeneratedValue
                groups.Numbers(0).Rounded = False
            End If

            If Subtrahend.Round Then
                groups.Numbers(1).ModifiedValue = Utilities.RoundToHighestValue(groups.Numbers(1).GeneratedValue)
                groups.Numbers(1).Rounded = True
            Else
                groups.Numbers(1).ModifiedValue = groups.Numbers(1).GeneratedValue
                groups.Numbers(1).Rounded = False
            End If
        Next

    End Sub
    ''' <summary>
    ''' Turns on decimal padding for both numbers. Without Currency, neither number is
    ''' currency-formatted. With Currency, the minuend always is, and the subtrahend is too only in
    ''' horizontal layout.
    ''' </summary>
    Public Overrides Sub SetFormatting()

        'Apply formatting to the number groups
        For Each groups As MyMath.NumberGroup In Me.NumberSet.Groups

            If Not Currency Then
                groups.Numbers(0).DecimalPadding = True
                groups.Numbers(0).Currency = False
                groups.Numbers(0).SetDecimalFormatting()
                groups.Numbers(1).DecimalPadding = True
                groups.Numbers(1).Currency = False
                groups.Numbers(1).SetDecimalFormatting()
            Else
                groups.Numbers(0).DecimalPadding = True
                groups.Numbers(0).Currency = True
                groups.Numbers(0).SetDecimalFormatting()

                If Orientation = OrientationEnumeration.Vertical Then
                    groups.Numbers(1).DecimalPadding = True
                    groups.Numbers(1).Currency = False
                    groups.Numbers(1).SetDecimalFormatting()
                Else
                    groups.Numbers(1).DecimalPadding = True
                    groups.Numbers(1).Currency = True
                    groups.Numbers(1).SetDecimalFormatting()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes one element named after ElementName. It contains the options of the set, the minuend
    ''' and the subtrahend, then the base class's content, then an Exercises element holding each
    ''' exercise. The two closing WriteEndElement calls end Exercises and then the set element, so
    ''' whatever is written in between must be balanced.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write the start element
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        'Write exercise set specific properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")

        'Write the base properties
        writer = MyBase.WriteElement(writer)

        'Write the start element
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        'Write each exercise in the collection
        For Each oExercise As AdvancedSubtractionExercise In Me.Items
            ' The For Each cast expects every item to be an AdvancedSubtractionExercise; any other
            ' item type raises InvalidCastException.
            writer = oExercise.WriteXml(writer)
        Next

        'Close exercises tag
        writer.WriteEndElement()

        'Close the exercise set tag
        writer.WriteEndElement()

        'Return the started XML document
        Return writer

    End Function

    ''' <summary>
    ''' Writes the same option blocks as WriteElement plus the base options, but with no enclosing
    ''' element and no exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write exercise set specific properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Minuend, "Minuend")
        XmlUtilities.WriteProperties(writer, Subtrahend, "Subtrahend")

        'Write the base properties
        writer = MyBase.WriteOptions(writer)

        'Return the started XML document
        Return writer

    End Function
    ''' <summary>
    ''' Restores the options, then rebuilds number groups from the Exercises element. Each child
    ''' element becomes a group, and each of its child elements becomes a Number: the first
    ''' attribute is parsed as GeneratedValue and the next as DecimalPlaces, so attribute order
    ''' matters. Groups are appended to NumberSet.Groups as they are read, and ModifiedValue is not
    ''' set here.
    ''' </summary>
    Public Overloads Overrides Sub ReadElement(ByVal iterator As XPath.XPathNodeIterator)

        ' A missing iterator leaves the set unchanged.
        If iterator Is Nothing Then Exit Sub

        'Read element properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
        XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")

        'Read the base properties
        MyBase.ReadElement(iterator)


        'Get the Exercises node
        Dim child As XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ' With matchSelf set to True, SelectDescendants also matches the current node, and only
        ' the first Exercises match is used.
        child.MoveNext()

        'Get the exercise groups
        child = child.Current.SelectChildren(XPath.XPathNodeType.Element)

        'Get the exercises
        If child.Count > 0 Then

            Do While child.MoveNext

                Dim oNumberGroup As NumberGroup = New NumberGroup
                Dim child2 As XPath.XPathNodeIterator = child.Current.SelectChildren(XPath.XPathNodeType.Element)
                Dim oNumber As Number

                Do While child2.MoveNext

                    'Create a new number
                    oNumber = New Number

                    'Get the face value
                    child2.Current.MoveToFirstAttribute()
                    ' The invariant culture keeps parsing independent of the user's number format,
                    ' and a non-integer value raises FormatException.
                    oNumber.GeneratedValue = Long.Parse(child2.Current.Value, CultureInfo.InvariantCulture)

                    'Get the format
                    child2.Current.MoveToNextAttribute()
                    oNumber.DecimalPlaces = Integer.Parse(child2.Current.Value, CultureInfo.InvariantCulture)

                    'Add number to collection
                    oNumberGroup.Numbers.Add(oNumber)

                    'Return to the parent node
                    child2.Current.MoveToParent()

                Loop

                'Add number group to the collection
                NumberSet.Groups.Add(oNumberGroup)

            Loop
        End If
    End Sub

    ''' <summary>
    ''' Reads only the option blocks and base options, which is the same content WriteOptions
    ''' writes.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPath.XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        'Read element properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
        XmlUtilities.ReadProperties(iterator, Minuend, "Minuend", "MinuendProperties")
        XmlUtilities.ReadProperties(iterator, Subtrahend, "Subtrahend", "SubtrahendProperties")

        'Read the base properties
        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns True only when the item is an exercise of this type and its Edit call returns True.
    ''' In that case the answer-bank entry at the exercise's index is replaced with the new
    ''' formatted solution. Every other path returns False and changes nothing.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean

        If item Is Nothing Then Return False

        'Get the answer editor
        If item.ItemType = ItemTypeEnumeration.Exercise Then

            'Cast to a subtraction exercise
            Dim oExercise As AdvancedSubtractionExercise = TryCast(item, AdvancedSubtractionExercise)
            If oExercise Is Nothing = False Then

                'Display answer editor
                If oExercise.Edit = True Then

                    'Update the answer bank
                    AnswerBank.ChangeAnswerBank(oExercise.ExerciseIndex, oExercise.NumberGroup.Solution.FormattedValue)

                    Return True

                End If
            End If
        End If

        Return False

    End Function

#End Region

#Region "ICloneable Methods"

    ''' <summary>
    ''' MemberwiseClone shares reference members, so NumberSet and both option objects are replaced
    ''' with their own clones. The copy is then passed to the Clone overload that takes it, which
    ''' handles the inherited members.
    ''' </summary>
    Public Overrides Function Clone() As Object

        'Create shallow copy
        Dim retVal As AdvancedSubtraction = CType(MemberwiseClone(), AdvancedSubtraction)

        'Clone objects
        retVal.NumberSet = CType(NumberSet.Clone, NumberSet)
        retVal.Minuend = CType(Minuend.Clone, MinuendProperties)
        retVal.Subtrahend = CType(Subtrahend.Clone, SubtrahendProperties)

        'Call clone base properties
        retVal = CType(Clone(retVal), AdvancedSubtraction)

        'Return shallow copy with cloned objects
        Return retVal

    End Function

#End Region

End Class
