' Models a division activity: it generates random dividend/divisor pairs, turns them into
' exercises with computed answers, and saves or loads settings and exercises as XML.
' GenerateNewData builds one two-number group per exercise and fills it through
' GenerateNumberPairs. SetDecimalPlaces, SetRounding and SetFormatting then adjust each group's
' numbers, and CreateExercises wraps each group in an exercise that calculates its solution.
' Within the groups built here, Numbers(0) is the dividend and Numbers(1) the divisor. The shared
' Currency flag changes the dividend's decimals, rounding and formatting, the answer rounding, and
' whether the dividend's Decimals row can be edited.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports VisualHint
Imports VisualHint.SmartPropertyGrid
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.XPath

''' <summary>
''' Division activity whose operand settings live in two separate property objects, Dividend and
''' Divisor, which are cloned and serialized alongside the activity's own settings.
''' </summary>
Public Class AdvancedDivision
    Inherits AdvancedOperations


#Region "Constructors"

    ''' <summary>
    ''' ElementName is assigned before the active-state lookup because it is the key passed to that
    ''' lookup and also the XML element name used by WriteElement.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "AdvancedDivision"
        Name = "Advanced Division"
        IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)
        Me.Instructions.Text = My.Resources.InstructionsDivision
        Me.HasAnswerBank = True
    End Sub

#End Region


#Region "Objects"

    ''' <summary>
    ''' Range, distribution, decimals and rounding settings for the first number of every group.
    ''' </summary>
    Private _dividend As DividendProperties = New DividendProperties
    Public Property Dividend() As DividendProperties
        Get
            Return _dividend
        End Get
        Set(ByVal value As DividendProperties)
            _dividend = value
        End Set
    End Property
    ''' <summary>
    ''' Range, distribution, decimals and rounding settings for the second number of every group.
    ''' </summary>
    Private _divisor As DivisorProperties = New DivisorProperties
    Public Property Divisor() As DivisorProperties
        Get
            Return _divisor
        End Get
        Set(ByVal value As DivisorProperties)
            _divisor = value
        End Set
    End Property
    ''' <summary>
    ''' Decimal places used for each exercise's answer when Currency is off; with Currency on,
    ''' CreateExercises uses RoundTo3 instead. The six labels are the grid's display texts for the
    ''' enum values.
    ''' </summary>
    Private _roundAnswers As Enumerations.DecimalRoundingEnumeration = Enumerations.DecimalRoundingEnumeration.RoundTo3
    <System.ComponentModel.Browsable(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("1 Decimal", "2 Decimals", "3 Decimals", "4 Decimals", "5 Decimals", "6 Decimals")>
    Public Property RoundAnswers() As Enumerations.DecimalRoundingEnumeration
        Get
            Return _roundAnswers
        End Get
        Set(ByVal value As Enumerations.DecimalRoundingEnumeration)
            _roundAnswers = value
        End Set
    End Property

    ''' <summary>
    ''' When True, the dividend gets exactly 2 decimals, currency formatting and no rounding,
    ''' answers round to RoundTo3, and the dividend's Decimals row is disabled in the grid.
    ''' </summary>
    Private _currency As Boolean
    <System.ComponentModel.Browsable(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("", "")>
    Public Property Currency() As Boolean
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
    ''' Appends this activity's rows under the category returned by GetSecondaryProperties, then the
    ''' dividend and divisor subcategories, and closes with GetFinalProperties. The Dividend rows
    ''' read Currency only when the grid is built, so the Decimals row's enabled state shows the
    ''' value at that moment. Rows tagged ExerciseSetUpdate differ from the range rows tagged
    ''' ExerciseSetGenerate in the Dividend and Divisor objects.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim pe As PropertyEnumerator = Nothing
        Dim cop As PropertyEnumerator = Nothing
        cop = GetSecondaryProperties(propGrid)
        pe = propGrid.AppendProperty(cop, 6, "Currency", Me, "Currency", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New SmartPropertyGrid.PropertyCheckboxLook
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Determines whether exercises are formatted as currency."

        pe = propGrid.AppendProperty(cop, 1, "Round Answers", Me, "RoundAnswers", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("list")
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Determines how many decimal places the answers are rounded to."
        Me.Dividend.GetProperties(propGrid, cop, "Dividend", Me.Currency)
        Me.Divisor.GetProperties(propGrid, cop, "Divisor")
        GetFinalProperties(propGrid)
    End Sub
    ''' <summary>
    ''' Discards all groups and creates NumberOfExercises new ones, each holding two empty numbers,
    ''' before any values are drawn. With zero exercises, no groups are created and
    ''' GenerateNumberPairs has nothing to fill.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        NumberSet.Groups.Clear()
        For i As Integer = 0 To Me.NumberOfExercises - 1
            Dim group As New MyMath.NumberGroup
            Dim num As MyMath.Number
            num = New MyMath.Number
            group.Numbers.Add(num)
            num = New MyMath.Number
            group.Numbers.Add(num)
            NumberSet.Groups.Add(group)
        Next
        GenerateNumberPairs()
        ' Raises the duplicate flag when at least one group still matched another after every
        ' retry.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' Fills every existing group with a random dividend and divisor, retrying a pair while it
    ''' duplicates another group. Bounds and distributions are read once, and the digit ranges from
    ''' SetRanges are computed once and reused for every draw.
    ''' </summary>
    Private Sub GenerateNumberPairs()
        Dim dividendLow As Long = Me.Dividend.RangeLow
        Dim divisorLow As Long = Me.Divisor.RangeLow
        Dim dividendHigh As Long = Me.Dividend.RangeHigh
        Dim divisorHigh As Long = Me.Divisor.RangeHigh
        Dim dividendDistribution As Enumerations.DistributionEnumeration = Me.Dividend.Distribution
        Dim divisorDistribution As Enumerations.DistributionEnumeration = Me.Divisor.Distribution
        ' DuplicateCount counts only groups that never escaped a duplicate, so it is reset before
        ' every run.
        DuplicateCount = 0
        ' Each low bound is passed through CheckMinValue against its high bound before it is used
        ' for ranges or draws.
        dividendLow = MyMath.NumberSet.CheckMinValue(dividendLow, dividendHigh)
        divisorLow = MyMath.NumberSet.CheckMinValue(divisorLow, divisorHigh)
        Dim groupIndex As Integer = 0
        Dim dividendRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(dividendLow, dividendHigh)
        Dim divisorRanges As MyCollections.TCollection(Of MyMath.DigitRange) = MyMath.Utilities.SetRanges(divisorLow, divisorHigh)
        For Each group As MyMath.NumberGroup In NumberSet.Groups
            Dim dividendNumber As MyMath.Number = group.Numbers(0)
            Dim divisorNumber As MyMath.Number = group.Numbers(1)
            ' Retry counter for this group only; it starts again at 0 for the next group.
            Dim counter2 As Integer = 0
            Do
                dividendNumber.GeneratedValue = MyMath.Utilities.GetRandomLong(dividendLow, dividendHigh, dividendDistribution, dividendRanges)
                divisorNumber.GeneratedValue = MyMath.Utilities.GetRandomLong(divisorLow, divisorHigh, divisorDistribution, divisorRanges)
                ' A zero draw becomes 1, so a divisor is never zero. For example, a divisor range
                ' of -5 to 5 that draws 0 yields 1.
                If dividendNumber.GeneratedValue = 0 Then dividendNumber.GeneratedValue = 1
                If divisorNumber.GeneratedValue = 0 Then divisorNumber.GeneratedValue = 1
                ' groupIndex is the group's position in NumberSet.Groups. A pair with no match
                ' ends the retries immediately.
                If NumberSet.CheckForDuplicates(groupIndex, group) = False Then
                    Exit Do
                End If
                ' Trace: tries run with counter2 = 0 to 1000. If the attempt at 1000 is still a
                ' duplicate, it is counted once, counter2 becomes 1001 and the loop ends, keeping
                ' that duplicate pair. That makes at most 1001 draws per group.
                If counter2 = 1000 Then DuplicateCount += 1
                counter2 += 1
            Loop Until counter2 > 1000
            groupIndex += 1
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' Rebuilds Items from the current groups, one exercise per group, in group order. Each
    ''' exercise receives its rounding setting before CalculateSolution, so the answer uses that
    ''' setting.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To NumberSet.Groups.Count - 1
            Dim ex As New AdvancedDivisionExercise(NumberSet.Groups(i))
            If Me.Currency = False Then
                ex.RoundAnswer = Me.RoundAnswers
            Else
                ex.RoundAnswer = Enumerations.DecimalRoundingEnumeration.RoundTo3
            End If
            ex.CalculateSolution()
            ' ExerciseIndex equals the group's position, and EditItem uses it to find the matching
            ' answer bank entry.
            ex.ExerciseIndex = i
            Me.Items.Add(ex)
        Next
    End Sub
    ''' <summary>
    ''' Picks each number's decimal places from arrays built from the Decimals settings, with
    ''' GetDecimalPlaces given a size of 100. The array index comes from a separate
    ''' GetDecimalCounter call for each number.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()
        Dim dividendDecimals() As Integer = MyMath.Utilities.GetDecimalPlaces(Dividend.Decimals, 100)
        Dim divisorDecimals() As Integer = MyMath.Utilities.GetDecimalPlaces(Divisor.Decimals, 100)
        For Each exercise As MyMath.NumberGroup In NumberSet.Groups
            If Me.Currency = False Then
                exercise.Numbers(0).DecimalPlaces = dividendDecimals(MyMath.Utilities.GetDecimalCounter())
            Else
                ' Currency fixes the dividend at 2 decimals, cents style, whatever
                ' Dividend.Decimals says. The divisor always follows its own setting.
                exercise.Numbers(0).DecimalPlaces = 2
            End If
            exercise.Numbers(1).DecimalPlaces = divisorDecimals(MyMath.Utilities.GetDecimalCounter())
        Next
    End Sub
    ''' <summary>
    ''' Recomputes ModifiedValue from GeneratedValue on every call, so repeated calls give the same
    ''' result instead of rounding an already rounded value.
    ''' </summary>
    Public Overrides Sub SetRounding()
        For Each group As MyMath.NumberGroup In NumberSet.Groups
            ' Dividend rounding needs both Round on and Currency off. The divisor checks only its
            ' own Round flag.
            If Dividend.Round = True And Me.Currency = False Then
                group.Numbers(0).ModifiedValue = MyMath.Utilities.RoundToHighestValue(group.Numbers(0).GeneratedValue)
                group.Numbers(0).Rounded = True
            Else
                group.Numbers(0).ModifiedValue = group.Numbers(0).GeneratedValue
                group.Numbers(0).Rounded = False
            End If
            If Divisor.Round = True Then
                group.Numbers(1).ModifiedValue = MyMath.Utilities.RoundToHighestValue(group.Numbers(1).GeneratedValue)
                group.Numbers(1).Rounded = True
            Else
                group.Numbers(1).ModifiedValue = group.Numbers(1).GeneratedValue
                group.Numbers(1).Rounded = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Both numbers always get decimal padding; the only difference between branches is the
    ''' dividend's Currency flag. The divisor is never formatted as currency. SetDecimalFormatting
    ''' runs after the flags are set so it sees them.
    ''' </summary>
    Public Overrides Sub SetFormatting()
        For Each exercisefmt As MyMath.NumberGroup In NumberSet.Groups
            If Me.Currency = False Then
                exercisefmt.Numbers(0).DecimalPadding = True
                exercisefmt.Numbers(0).Currency = False
                exercisefmt.Numbers(0).SetDecimalFormatting()
            Else
                exercisefmt.Numbers(0).DecimalPadding = True
                exercisefmt.Numbers(0).Currency = True
                exercisefmt.Numbers(0).SetDecimalFormatting()
            End If
            exercisefmt.Numbers(1).DecimalPadding = True
            exercisefmt.Numbers(1).Currency = False
            exercisefmt.Numbers(1).SetDecimalFormatting()
        Next
    End Sub

    ''' <summary>
    ''' Writes one element named by ElementName holding the General, Dividend and Divisor property
    ''' blocks, then the base content, then an Exercises element with one entry per item.
    ''' ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")
        'Write properties
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        ' Uses the same writer instance; the returned value is not needed for the operand blocks.
        XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        writer = MyBase.WriteElement(writer)
        'Write exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each ex As Items.Exercise In Me.Items
            writer = ex.WriteXml(writer)
        Next
        ' The first end tag closes Exercises; the second closes the activity element.
        writer.WriteEndElement()
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Writes the same three property blocks and base options as WriteElement but no exercises, so
    ''' only settings are stored.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Me.Dividend, "Dividend")
        XmlUtilities.WriteProperties(writer, Me.Divisor, "Divisor")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function
    ''' <summary>
    ''' Reverses WriteElement: it restores the three property blocks and base state, then rebuilds
    ''' number groups from the Exercises element. A Nothing iterator leaves the object unchanged.
    ''' Groups read here are appended to NumberSet.Groups; nothing is cleared first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
            XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")
            MyBase.ReadElement(iterator)
            'Read exercise set parameters
            Dim i2 As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
            i2.MoveNext()
            ' Every child element of Exercises is a group, and every child of a group is one
            ' number.
            i2 = i2.Current.SelectChildren(XPathNodeType.Element)
            If i2.Count > 0 Then
                While i2.MoveNext
                    Dim ng As New MyMath.NumberGroup
                    Dim i3 As XPathNodeIterator = i2.Current.SelectChildren(XPathNodeType.Element)
                    Dim num As MyMath.Number
                    While i3.MoveNext()
                        num = New MyMath.Number
                        ' Relies on attribute order: the first attribute is the generated value
                        ' and the second is the decimal places. Both are parsed with the invariant
                        ' culture, and a non-numeric value throws a FormatException.
                        i3.Current.MoveToFirstAttribute()
                        num.GeneratedValue = Long.Parse(i3.Current.Value, CultureInfo.InvariantCulture)
                        i3.Current.MoveToNextAttribute()
                        num.DecimalPlaces = Integer.Parse(i3.Current.Value, CultureInfo.InvariantCulture)
                        ng.Numbers.Add(num)
                        ' Returns the navigator from the attribute to its element so that i3 can
                        ' move to the next number.
                        i3.Current.MoveToParent()
                    End While
                    Me.NumberSet.Groups.Add(ng)
                End While
            End If
        End If
    End Sub
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")
            XmlUtilities.ReadProperties(iterator, Me.Dividend, "Dividend", "DividendProperties")
            XmlUtilities.ReadProperties(iterator, Me.Divisor, "Divisor", "DivisorProperties")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when a successful edit has been applied. Only Exercise items that cast to
    ''' AdvancedOperationsExercise are edited; anything else, or a cancelled edit, returns False.
    ''' After an edit, the answer bank entry at the exercise's index gets the new formatted
    ''' solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim ad As AdvancedOperationsExercise = TryCast(item, AdvancedOperationsExercise)
                If ad IsNot Nothing Then
                    If ad.Edit() Then
                        Me.AnswerBank.ChangeAnswerBank(ad.ExerciseIndex, ad.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' MemberwiseClone shares reference fields with the original. The NumberSet, Dividend and
    ''' Divisor are therefore replaced with copies after the base Clone overload runs, so changes to
    ''' the clone's numbers or operand settings do not reach the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim ad As AdvancedDivision = DirectCast(MemberwiseClone(), AdvancedDivision)
        ad = DirectCast(Clone(ad), AdvancedDivision)
        ad.NumberSet = DirectCast(Me.NumberSet.Clone(), MyMath.NumberSet)
        ad.Dividend = DirectCast(Me.Dividend.Clone(), DividendProperties)
        ad.Divisor = DirectCast(Me.Divisor.Clone(), DivisorProperties)
        Return ad
    End Function

#End Region

End Class

''' <summary>
''' Dividend settings with a default range of 100 to 999 and a validator bound of
''' ±9,999,999,999,999. A shallow clone is enough because every field is a value type or an
''' immutable string.
''' </summary>
Public Class DividendProperties
    Implements ICloneable

    Public Function Clone() As Object Implements ICloneable.Clone
        Return DirectCast(MyBase.MemberwiseClone(), DividendProperties)
    End Function
    Private _rangeHigh As Long = 999
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999L, 9999999999999L)>
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property
    Private _rangeLow As Long = 100
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999L, 9999999999999L)>
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    ''' <summary>
    ''' Decimals is a string edited by a custom editor and interpreted by GetDecimalPlaces; it
    ''' defaults to "0".
    ''' </summary>
    Private _decimals As String = CStr(0)
    <System.ComponentModel.Browsable(True)>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
    Editor(GetType(Properties.Editors.EditorDecimals), GetType(UITypeEditor))>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property

    Private _round As Boolean
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

    ''' <summary>
    ''' Adds one subcategory with rows bound by name to this object's properties. isCurrency
    ''' disables only the Decimals row, because SetDecimalPlaces ignores this setting when Currency
    ''' is on.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String, ByVal isCurrency As Boolean)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim pe As PropertyEnumerator = Nothing
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        ' The grid comment's limits are formatted with the current culture's group separators, and
        ' they repeat the validator bounds on RangeHigh and RangeLow, so both must change
        ' together.
        Dim rangeLimits As String = CLng(-9999999999999).ToString("N0", CultureInfo.CurrentCulture) & " to " & CLng(9999999999999).ToString("N0", CultureInfo.CurrentCulture)
        pe = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        pe.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeLimits
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        pe.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeLimits
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
        ' The row is as tall as the number of displayed values, one line per radio button.
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues().Length
        pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(subcategoryEnum, 8004, "Decimals", Me, "Decimals", "")
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Sets the number of decimal places in each number."
        If isCurrency Then propGrid.EnableProperty(pe, False)

        pe = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New SmartPropertyGrid.PropertyCheckboxLook
        pe.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
    End Sub


End Class

''' <summary>
''' Divisor settings with a default range of 10 to 99 and a narrower validator bound of ±99,999.
''' Unlike the dividend, these settings are never overridden by Currency.
''' </summary>
Public Class DivisorProperties
    Implements ICloneable

    Public Function Clone() As Object Implements ICloneable.Clone
        Return DirectCast(MyBase.MemberwiseClone(), DivisorProperties)
    End Function
    Private _rangeHigh As Long = 99
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99999L, 99999L)>
    Public Property RangeHigh() As Long
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Long)
            _rangeHigh = value
        End Set
    End Property
    Private _rangeLow As Long = 10
    <System.ComponentModel.Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -99999L, 99999L)>
    Public Property RangeLow() As Long
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Long)
            _rangeLow = value
        End Set
    End Property
    Private _distribution As Enumerations.DistributionEnumeration = Enumerations.DistributionEnumeration.Normal
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution() As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property
    Private _decimals As String = CStr(0)
    <System.ComponentModel.Browsable(True)>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)),
    Editor(GetType(Properties.Editors.EditorDecimals), GetType(UITypeEditor))>
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property
    Private _round As Boolean
    <System.ComponentModel.Browsable(True)>
    <PropertyValueDisplayedAs("", "")>
    Public Property Round() As Boolean
        Get
            Return _round
        End Get
        Set(ByVal value As Boolean)
            _round = value
        End Set
    End Property

    ''' <summary>
    ''' Mirrors the dividend version but takes no currency flag, so its Decimals row always stays
    ''' editable.
    ''' </summary>
    Public Sub GetProperties(ByVal propGrid As SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim subcategoryEnum As PropertyEnumerator = Nothing
        Dim pe As PropertyEnumerator = Nothing
        subcategoryEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
        ' The limits are built with CInt, which is wide enough for ±99,999. They match the
        ' validator bounds on this class's range properties.
        Dim rangeLimits As String = CInt(-99999).ToString("N0", CultureInfo.CurrentCulture) & " to " & CInt(99999).ToString("N0", CultureInfo.CurrentCulture)
        pe = propGrid.AppendProperty(subcategoryEnum, 1, "Range High", Me, "RangeHigh", "")
        pe.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeLimits
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(subcategoryEnum, 1, "Range Low", Me, "RangeLow", "")
        pe.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeLimits
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(subcategoryEnum, 3, "Distribution", Me, "Distribution", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pe.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
        pe.Property.HeightMultiplier = pe.Property.Value.GetDisplayedValues().Length
        pe.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        pe = propGrid.AppendProperty(subcategoryEnum, 1, "Decimals", Me, "Decimals", "")
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        pe.Property.Comment = "Sets the number of decimal places in each number."

        pe = propGrid.AppendProperty(subcategoryEnum, 2, "Round", Me, "Round", "")
        pe.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        pe.Property.Value.Look = New SmartPropertyGrid.PropertyCheckboxLook
        pe.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        pe.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
    End Sub

End Class
