' Builds a set of fraction-comparison exercises, each pairing two randomly generated fractions.
' ExerciseSetGenerate runs GenerateNewData to fill FractionGroups, then CreateExercises wraps each
' group in a ComparingFractionsExercise and CreateStructure lays them out. SetupAfterOpen repeats
' only the last two steps, using groups that ReadElement rebuilt from the saved exercise XML.
' FractionGroups is the shared state: exercises are built from it by position, and EditItem writes
' edited groups back into the same position. The grid settings (formats, denominators, common
' denominators, whole-number range) drive generation and are saved as "General" attributes.
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyGraphics
Imports ZallaLor.MathResourceStudio6.MyMath.Numbers
Imports ZallaLor.MathResourceStudio6.MyMath.Objects
Imports ZallaLor.MathResourceStudio6.MyMath.Utilities
Imports System.Xml
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace Fractions
Public Class ComparingFractions
    Inherits DocData.ExerciseSet

#Region "Class Members"
    ''' <summary>
    ''' One group per exercise, in exercise order; a group's index is the ExerciseIndex that
    ''' CreateExercises assigns and EditItem uses to write edits back.
    ''' </summary>
    Private _fractionGroups As New TCollection(Of FractionGroup)
    ''' <summary>
    ''' Read as an integer bit set by GetSelectedIncludeOptions: 1 proper, 2 improper, 4 equivalent,
    ''' 8 whole numbers, so the default sets only the proper bit.
    ''' </summary>
    Private _include As IncludeEnumerations = IncludeEnumerations.Proper
    ''' <summary>
    ''' Pipe-separated list that GenerateNewData hands to GetRandomIntegerArray to build the pool
    ''' denominators are drawn from.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
    Private _commonDenominators As Boolean
    ''' <summary>
    ''' Together with _rangeLow, bounds the whole-number part drawn for the "wholenumber" format.
    ''' </summary>
    Private _rangeHigh As Integer = 9
    Private _rangeLow As Integer = 1

#End Region

#Region "Properties"

    Public ReadOnly Property FractionGroups As TCollection(Of FractionGroup)
        Get
            Return _fractionGroups
        End Get
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"Proper Fractions", "Improper Fractions", "Equivalent Fractions", "Whole Numbers"})>
    Public Property IncludeOptions() As IncludeEnumerations
        Get
            Return _include
        End Get
        Set(value As IncludeEnumerations)
            _include = value
        End Set
    End Property

    <Browsable(True)>
    <Editor(GetType(Properties.Editors.EditorDenominators), GetType(UITypeEditor))>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    Public Property Denominators As String
        Get
            Return _denominators
        End Get
        Set(value As String)
            _denominators = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property CommonDenominators As Boolean
        Get
            Return _commonDenominators
        End Get
        Set(value As Boolean)
            _commonDenominators = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), 1, 99)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

#End Region

#Region "ISPGable Implementation"

    ''' <summary>
    ''' Registers the editable settings under the category from GetInitialProperties, then a
    ''' "Cardinal Numbers" subcategory for the range, and ends with GetFinalProperties. All five
    ''' entries carry the ExerciseSetGenerate tag, matching the settings GenerateNewData reads.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))
        Dim catGeneral As PropertyEnumerator = Nothing
        Dim catGeneralFractions As PropertyEnumerator = Nothing
        Dim catCardinalNumbers As PropertyEnumerator = Nothing
        Dim subCardinalNumbers As PropertyEnumerator = Nothing
        'Set Property Categories. 
        catGeneral = GetInitialProperties(propGrid)
        catGeneralFractions = propGrid.AppendProperty(catGeneral, 2, "Fraction Formats", Me, "IncludeOptions", "")
        catGeneralFractions.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        catGeneralFractions.Property.Value.Look = New PropertyCheckboxLook()
        ' One row per displayed label, so the four format checkboxes each get their own line.
        catGeneralFractions.Property.HeightMultiplier = catGeneralFractions.Property.Value.GetDisplayedValues().Length
        catGeneralFractions.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        catGeneralFractions.Property.Comment = "Sets optional fraction values and formats. NOTE: If no fraction formats are selected, the activity will default to proper fractions."
        catGeneralFractions = propGrid.AppendProperty(catGeneral, 1, "Denominators", Me, "Denominators", "")
        catGeneralFractions.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        catGeneralFractions.Property.Comment = "Sets the possible denominator values."
        catGeneralFractions = propGrid.AppendProperty(catGeneral, 2, "Common Denominators", Me, "CommonDenominators", "")
        catGeneralFractions.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        catGeneralFractions.Property.Value.Look = New PropertyCheckboxLook()
        catGeneralFractions.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        catGeneralFractions.Property.Comment = "Specifies whether denominators are common in each exercise."

        catCardinalNumbers = propGrid.AppendSubCategory(catGeneral, 1, "Cardinal Numbers")
        subCardinalNumbers = propGrid.AppendProperty(catCardinalNumbers, 1, "Range High", Me, "RangeHigh", "")
        subCardinalNumbers.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 99."
        subCardinalNumbers.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subCardinalNumbers = propGrid.AppendProperty(catCardinalNumbers, 1, "Range Low", Me, "RangeLow", "")
        subCardinalNumbers.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 99."
        subCardinalNumbers.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region "New"

    ''' <summary>
    ''' ElementName becomes the XML element name that WriteElement opens.
    ''' </summary>
    Sub New()
        ElementName = "Fractions.ComparingFractions"
        Name = "Comparing Fractions"
        Instructions.Text = "Compare the fractions."
        HasAnswerBank = False
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Order matters: data must exist before exercises are built from it, and exercises must exist
    ''' before their structure is laid out.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Keeps the current fraction groups and only recomputes each exercise's answer.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' No new data is generated here; exercises are rebuilt from the FractionGroups that
    ''' ReadElement filled.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

#Region "Helper Methods"

    Public Overrides Sub GenerateNewData()
        Dim currentGroup As FractionGroup
        Dim num1 As Integer
        Dim den1 As Integer
        Dim whole1 As Integer
        Dim num2 As Integer
        Dim den2 As Integer
        Dim whole2 As Integer
        Dim multiplier As Integer
        Dim fraction1 As Fraction
        Dim fraction2 As Fraction
        Dim includeIndex As Integer
        Dim includedDenominators() As Integer
        Dim selectedIncludeOptions As New ArrayList
        Dim includeOption As String = String.Empty
        ' Always holds at least one format name, so the index draws below always have a target.
        selectedIncludeOptions = GetSelectedIncludeOptions()
        ' Denominators are later picked from this array through GetRandomCounter200 rather than
        ' from the raw string.
        includedDenominators = GetRandomIntegerArray(Me.Denominators, 200)
        Dim lowValue As Integer
        Dim highValue As Integer
        lowValue = Me.RangeLow
        highValue = Me.RangeHigh
        ' The low bound is passed through CheckMinValue with the high bound before both are used
        ' for whole-number draws.
        lowValue = CheckMinValue(lowValue, highValue)

        FractionGroups.Clear()
        ' Counts groups that were still duplicates after every retry; reset per generation.
        DuplicateCount = 0
        For groupIndex As Integer = 0 To NumberOfExercises - 1
            'Create Fractions
            currentGroup = New FractionGroup()
            Dim _tries As Integer = 0
            ' Each pass rebuilds both fractions from scratch. A duplicate bumps _tries; when a
            ' duplicate arrives at _tries = 1000, it is counted and _tries becomes 1001, ending
            ' the loop, so there are at most 1001 attempts and the last duplicate is kept.
            Do
                currentGroup.Fractions.Clear()
                'Get random num/den/whole for first fraction. 
                includeIndex = GetRandomInteger(0, selectedIncludeOptions.Count)
                includeOption = selectedIncludeOptions(includeIndex).ToString()
                den1 = includedDenominators(GetRandomCounter200())
                num1 = MyRandom.Next(1, den1)
                whole1 = 0
                Select Case includeOption
                    Case "proper"
                        'num and den are already set. 
                    Case "improper"
                        ' Adds whole denominators to the numerator, e.g. den1 4, num1 3,
                        ' multiplier 2 gives 11/4.
                        multiplier = MyRandom.Next(1, 3)
                        num1 = (den1 * multiplier) + num1
                    Case "equivalent"
                        ' Scales both parts by the same factor, e.g. 2/5 with multiplier 3 becomes
                        ' 6/15, equal in value but not in lowest terms.
                        multiplier = MyRandom.Next(2, 7)
                        num1 = (num1 * multiplier)
                        den1 = (den1 * multiplier)
                    Case "wholenumber"
                        ' Keeps the drawn num/den and adds a whole part from the range, e.g. 3
                        ' with 2/5 for low 1, high 9.
                        whole1 = MyRandom.Next(lowValue, highValue + 1)
                End Select
                fraction1 = New Fraction(num1, den1, whole1)
                currentGroup.Fractions.Add(fraction1)

                'Get random num/den/whole for second fraction. 

                includeIndex = GetRandomInteger(0, selectedIncludeOptions.Count)
                includeOption = selectedIncludeOptions(includeIndex).ToString()
                ' With common denominators, den2 copies den1 after any scaling, so a first
                ' fraction of 6/15 makes the second use 15.
                If CommonDenominators = False Then
                    den2 = includedDenominators(GetRandomCounter200())
                Else
                    den2 = den1
                End If
                num2 = MyRandom.Next(1, den2)
                whole2 = 0
                Select Case includeOption
                    Case "proper"
                        'num and den are already set. 
                    Case "improper"
                        multiplier = MyRandom.Next(1, 3)
                        num2 = (den2 * multiplier) + num2
                    Case "equivalent"
                        ' Scaling is skipped under common denominators so den2 stays equal to
                        ' den1; the second fraction then behaves like a proper one over that
                        ' denominator.
                        If CommonDenominators = False Then
                            multiplier = MyRandom.Next(2, 7)
                            den2 = den2 * multiplier
                            num2 = num2 * multiplier
                        End If
                    Case "wholenumber"
                        whole2 = MyRandom.Next(lowValue, highValue + 1)
                End Select
                fraction2 = New Fraction(num2, den2, whole2)
                currentGroup.Fractions.Add(fraction2)

                ' Only earlier groups in this generation are checked, since FractionGroups holds
                ' just those.
                If CheckForDuplicates(groupIndex, currentGroup) = True Then
                    If _tries = 1000 Then
                        DuplicateCount += 1
                    End If
                    _tries += 1
                Else
                    Exit Do
                End If
            Loop While _tries <= 1000
            FractionGroups.Add(currentGroup)
        Next
        ' Flags the set when any group had to be accepted as a duplicate.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Decodes the IncludeOptions integer one bit at a time, e.g. 5 gives "proper" and
    ''' "equivalent", 15 gives all four. The strings must match the Case labels in GenerateNewData
    ''' exactly, or a picked format falls through with no branch taken.
    ''' </summary>
    Private Function GetSelectedIncludeOptions() As ArrayList
        Dim selectedIncludes As New ArrayList
        Dim includeValue As Integer = CInt(IncludeOptions)
        Select Case includeValue
            Case 1, 3, 5, 7, 9, 11, 13, 15
                selectedIncludes.Add("proper")
        End Select
        Select Case includeValue
            Case 2, 3, 6, 7, 10, 11, 14, 15
                selectedIncludes.Add("improper")
        End Select
        Select Case includeValue
            Case 4, 5, 6, 7, 12, 13, 14, 15
                selectedIncludes.Add("equivalent")
        End Select
        Select Case includeValue
            Case 8, 9, 10, 11, 12, 13, 14, 15
                selectedIncludes.Add("wholenumber")
        End Select
        'If no options are selected, force proper fractions.
        If selectedIncludes.Count = 0 Then
            selectedIncludes.Add("proper")
        End If
        Return selectedIncludes
    End Function

    ''' <summary>
    ''' Compares each earlier group fraction-by-fraction in position order using Fraction's =
    ''' operator, so the same pair in swapped order does not count as a duplicate. Both groups are
    ''' expected to hold at least two fractions.
    ''' </summary>
    Private Function CheckForDuplicates(groupIndex As Integer, currentGroup As FractionGroup) As Boolean
        For subIndex As Integer = 0 To groupIndex - 1
            If FractionGroups(subIndex).Fractions(0) = currentGroup.Fractions(0) _
                    And FractionGroups(subIndex).Fractions(1) = currentGroup.Fractions(1) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds Items from scratch; ExerciseIndex equals the group's position in FractionGroups,
    ''' which EditItem relies on.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()
        Dim exercise As ComparingFractionsExercise
        For index As Integer = 0 To FractionGroups.Count - 1
            exercise = New ComparingFractionsExercise(FractionGroups(index))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = index
            Me.Items.Add(exercise)
        Next
    End Sub

    Private Overloads Sub CreateStructure()
        For Each exercise As Items.Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Private Sub CalculateSolutions()
        For Each exercise As Items.Exercise In Items
            exercise.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Applies fonts and numbering to each exercise, then equalises answer lines, and only then
    ''' calculates dimensions so sizes include the final answer-line width. The key font is 70% of
    ''' the main size, e.g. 12 pt becomes 8.4 pt.
    ''' </summary>
    Private Overloads Sub RefreshStructure()
        Dim formatFont As Font = Appearance.MyFont
        Dim formatKeyFont As New Font(formatFont.FontFamily, _
                CSng(formatFont.Size * 0.7), formatFont.Style)
        For Each item As Items.Item In Items
            CType(item, ComparingFractionsExercise).RefreshStructureFormat(formatFont, formatKeyFont, _
                    Appearance.MyColor, Appearance.MyKeyColor)
            CType(item, ComparingFractionsExercise).RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        SetAnswerLines()
        For Each item As Items.Item In Items
            CType(item, ComparingFractionsExercise).CalculateDimensions()
        Next
        formatKeyFont.Dispose()
    End Sub

    ''' <summary>
    ''' Two passes: find the widest answer label, then give every exercise that width so all answer
    ''' lines match, e.g. widths 40, 55, 30 all become 55. With no items nothing is set.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim longestLabel As Integer
        Dim testLabel As Integer
        For Each exercise As Items.Exercise In Items
            testLabel = exercise.AcquireAnswerLabelWidth()
            If testLabel > longestLabel Then
                longestLabel = testLabel
            End If
        Next
        For Each exercise As Items.Exercise In Items
            exercise.AnswerLineWidth = longestLabel
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

#End Region

#Region "Xml"

    ''' <summary>
    ''' Writes the settings as attributes, then the base structure, then an Exercises wrapper with
    ''' each exercise's own XML; ReadElement reads back in this same order.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        'Start Element. 
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        'Attributes. 
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Structure. 
        writer = MyBase.WriteElement(writer)
        'Exercises. 
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As ComparingFractionsExercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        'End Element. 
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Saves only the settings and base options, without any exercise data.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
        'Order Attributes. 
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        'Options. 
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Settings and base structure are read first, then each child of the Exercises element becomes
    ''' a FractionGroup that is appended to FractionGroups. Exercises are not built here;
    ''' SetupAfterOpen does that.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        'Order Attributes. 
        XmlUtilities.ReadProperties(iterator, Me, "General")
        'Structure. 
        MyBase.ReadElement(iterator)
        'Exercises. 
        Dim exercisesIterator As XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        ' Moves onto the first Exercises element found; its element children are the individual
        ' exercises.
        exercisesIterator.MoveNext()
        exercisesIterator = exercisesIterator.Current.SelectChildren(XPathNodeType.Element)
        If exercisesIterator.Count > 0 Then
            While exercisesIterator.MoveNext()
                Dim group As New FractionGroup()
                Dim fractionsIterator As XPathNodeIterator
                fractionsIterator = exercisesIterator.Current.SelectChildren(XPathNodeType.Element)
                ' Each element child is one fraction whose first three attributes must be whole,
                ' numerator and denominator in that order, since they are read by position, not by
                ' name.
                While fractionsIterator.MoveNext()
                    'Fraction. 
                    'Whole. 
                    fractionsIterator.Current.MoveToFirstAttribute()
                    Dim whole As Integer = IntegerStringToInvariantInteger(fractionsIterator.Current.Value)
                    fractionsIterator.Current.MoveToNextAttribute()
                    'Numerator. 
                    Dim numerator As Integer = IntegerStringToInvariantInteger(fractionsIterator.Current.Value)
                    fractionsIterator.Current.MoveToNextAttribute()
                    'Denominator. 
                    Dim denominator As Integer = IntegerStringToInvariantInteger(fractionsIterator.Current.Value)
                    Dim _fraction As New Fraction(numerator, denominator, whole)
                    group.Fractions.Add(_fraction)
                    ' Returns the navigator from the last attribute to the fraction element so the
                    ' next MoveNext continues among sibling fractions.
                    fractionsIterator.Current.MoveToParent()
                End While
                Me.FractionGroups.Add(group)
            End While
        End If
    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions: settings attributes first, then the base options.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        'Order Attributes. 
        XmlUtilities.ReadProperties(iterator, Me, "General")
        'Structure. 
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when an exercise accepted an edit; the group at its ExerciseIndex and its
    ''' answer-bank entry are then replaced, and every other case returns False.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        'Return if item was updated. 
        If item IsNot Nothing Then
            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As ComparingFractionsExercise = TryCast(item, ComparingFractionsExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        ' The edit gives the exercise a new group; the set saves and rebuilds from FractionGroups, so they take it too.
                        FractionGroups(exercise.ExerciseIndex) = exercise.FractionValueGroup
                        'Change Answer Bank. 
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.Solution.ToString())
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the reference to the group collection, so it is replaced by the
        ' result of the collection's own Clone before the Clone(Object) overload runs on the copy.
        Dim cloned As ComparingFractions = DirectCast(MyBase.MemberwiseClone(), ComparingFractions)
        cloned._fractionGroups = CType(Me.FractionGroups.Clone(), TCollection(Of FractionGroup))
        cloned = DirectCast(Clone(cloned), ComparingFractions)
        Return cloned
    End Function

#End Region

End Class
End Namespace
