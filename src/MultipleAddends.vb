' Builds addition exercises with several addends each. GenerateNewData picks an addend count for
' every exercise from the pipe-separated Addends setting, fills NumberSet with empty Numbers and
' has NumberSet draw their values within RangeLow..RangeHigh. SetRounding, SetDecimalPlaces and
' SetFormatting then set each Number's modified value, decimal places and currency or padding
' flags. CreateExercises wraps each group in a MultipleAddendsExercise with its solution.
' GetProperties exposes the settings in the property grid, and WriteElement and ReadElement store
' the settings and the numbers in one XML namespace.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Math
Imports System.Xml
Imports System.Xml.XPath

Imports VisualHint.SmartPropertyGrid

Imports ZallaLor.MathResourceStudio6.Exercises
Imports ZallaLor.MathResourceStudio6.MyMath

Public Class MultipleAddends : Inherits AdvancedOperations

#Region " Properties "

    ''' <summary>
    ''' Holds one addend count or a pipe-separated list such as "3|4", which GetNumberOfAddends
    ''' splits. Each entry is converted with CInt.
    ''' </summary>
    Private _addends As String = CStr(3)

    <Browsable(True)>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric) _
    )>
    <Editor(GetType(Properties.Editors.EditorAddends),
    GetType(System.Drawing.Design.UITypeEditor)
    )>
    Public Property Addends As String
        Get
            Return Me._addends
        End Get
        Set(value As String)
            Me._addends = value
        End Set
    End Property

    ''' <summary>
    ''' Upper bound handed to NumberSet.GenerateNewValues. The validator allows ±9999999999999999,
    ''' and neither setter compares the high bound with RangeLow.
    ''' </summary>
    Private _rangeHigh As Long = 99
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)>
    Public Property RangeHigh As Long
        Get
            Return _rangeHigh
        End Get
        Set(value As Long)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Long = 10
    <Browsable(True)>
    <PropertyValidator(GetType(PropertyValidatorMinMax), -9999999999999999L, 9999999999999999L)>
    Public Property RangeLow As Long
        Get
            Return _rangeLow
        End Get
        Set(value As Long)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Passed with the range bounds to NumberSet.GenerateNewValues. The grid shows the two values
    ''' as "Normal" and "Balanced".
    ''' </summary>
    Private _distribution As Enumerations.DistributionEnumeration _
        = Enumerations.DistributionEnumeration.Normal
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"Normal", "Balanced"})>
    Public Property Distribution As Enumerations.DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As Enumerations.DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    ''' <summary>
    ''' Read by SetRounding. When False, ModifiedValue is restored from GeneratedValue.
    ''' </summary>
    Private _round As Boolean
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property Round As Boolean
        Get
            Return _round
        End Get
        Set(value As Boolean)
            _round = value
        End Set
    End Property

    ''' <summary>
    ''' Parsed by Utilities.GetDecimalPlaces into a list of place counts. It is ignored when
    ''' Currency is set, because SetDecimalPlaces then uses 2.
    ''' </summary>
    Private _decimals As String = CStr(0)
    <Browsable(True)>
    <TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric) _
) _
    >
    <Editor(GetType(Properties.Editors.EditorDecimals),
    GetType(System.Drawing.Design.UITypeEditor)
    )>
    Public Property Decimals As String
        Get
            Return Me._decimals
        End Get
        Set(value As String)
            Me._decimals = value
        End Set
    End Property

    Private _currency As Boolean
    <Browsable(True)>
    <PropertyValueDisplayedAs(New String() {"", ""})>
    Public Property Currency As Boolean
        Get
            Return _currency
        End Get
        Set(value As Boolean)
            _currency = value
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Appends this activity's rows between the rows from GetSecondaryProperties and
    ''' GetFinalProperties. Rows that change how numbers are generated are tagged
    ''' ExerciseSetGenerate. Round, Currency and Decimals only change existing numbers, so they are
    ''' tagged ExerciseSetUpdate.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)

        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim propEnum As PropertyEnumerator = Nothing
        Dim propEnum0 As PropertyEnumerator = Nothing

        propEnum = GetSecondaryProperties(propGrid)

        propEnum0 = propGrid.AppendProperty(propEnum, 1, "Addends", Me, "Addends", "")
        'Set Tag -
        propEnum0.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum0.Property.Comment = "Sets the number of addends in each exercise. Select multiple values to vary the number of addends. Example: 3|4 will produce a set of 3 and 4 addend exercises."

        ' Built from the same bounds as the validators on RangeHigh and RangeLow, formatted with
        ' group separators in the current culture. In an English culture it reads
        ' "-9,999,999,999,999,999 to 9,999,999,999,999,999".
        Dim RangeStr As String _
         = (-9999999999999999L).ToString("N0", CultureInfo.CurrentCulture) _
         & " to " _
         & (9999999999999999L).ToString("N0", CultureInfo.CurrentCulture)

        propEnum0 = propGrid.AppendProperty(propEnum, 1, "Range High", Me, "RangeHigh", "")
        propEnum0.Property.Comment _
            = "Sets the high end of the value range. Valid values: " _
            & RangeStr
        propEnum0.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum0 = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, "RangeLow", "")
        propEnum0.Property.Comment _
            = "Sets the low end of the value range. Valid values: " _
            & RangeStr
        propEnum0.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum0 = propGrid.AppendProperty(propEnum, 3, "Distribution", Me, _
                                            "Distribution", "")
        propEnum0.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum0.Property.Value.Look = New PropertyRadioButtonLook
        ' Sets the row height to the number of displayed choices, which is two here, so that both
        ' radio buttons fit.
        propEnum0.Property.HeightMultiplier _
        = propEnum0.Property.Value.GetDisplayedValues.Length
        propEnum0.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        propEnum0.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        propEnum0 = propGrid.AppendProperty(propEnum, 2, "Round", Me, "Round", "")
        propEnum0.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum0.Property.Value.Look = New PropertyCheckboxLook
        propEnum0.Property.Comment = "Determines whether numbers are rounded down to highest value. Example: 289 becomes 200."
        propEnum0.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        propEnum0 = propGrid.AppendProperty(propEnum, 6, "Currency", Me, "Currency", "")
        propEnum0.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        propEnum0.Property.Value.Look = New PropertyCheckboxLook
        propEnum0.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum0.Property.Comment = "Determines whether exercises are formatted as currency."

        'Decimals
        propEnum0 = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, "Decimals", "")
        propEnum0.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        ' propEnum0 still refers to the Decimals row at the currency check that follows. Currency
        ' mode therefore disables only Decimals, which matches the fixed two places used by
        ' SetDecimalPlaces.
        propEnum0.Property.Comment = "Sets the number of decimal places in each number."

        'Disable properties -
        If Me.Currency Then propGrid.EnableProperty(propEnum0, False)

        GetFinalProperties(propGrid)

    End Sub

#End Region

    Public Sub New()
        MyBase.New()

        ' ElementName serves as the XML element name in WriteElement and as the key for looking up
        ' the workspace's active state.
        ElementName = "MultipleAddends"
        Name = "Multiple Addends"
        IsActiveActivity = My.Forms.FormWorkspace.GetSetReferenceIsActive(ElementName)
        Instructions.Text = My.Resources.InstructionsAddition
        ' Enables the answer bank that EditItem updates after an exercise is edited.
        HasAnswerBank = True

    End Sub

    ''' <summary>
    ''' Clears the groups, creates NumberOfExercises groups holding blank Numbers, and then has
    ''' NumberSet fill them with values in one call.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim i As Integer
        Dim j As Integer

        Dim number As Number
        Dim group As NumberGroup

        ' Holds one entry per exercise, so indexing it with i inside the loop stays within its
        ' bounds.
        Dim numberOfAddends() As Integer = GetNumberOfAddends()

        NumberSet.Groups.Clear()

        For i = 0 To NumberOfExercises - 1

            group = New NumberGroup
            ' For example, with Addends "3|4" and counts {4, 3}, the first group gets four Numbers
            ' and the second gets three.
            For j = 0 To numberOfAddends(i) - 1
                number = New Number
                group.Numbers.Add(number)
            Next

            NumberSet.Groups.Add(group)

        Next

        ' GenerateNewValues returns a count of duplicates. ShowDuplicates is only ever set to True
        ' here and is not reset when the count is zero.
        Me.DuplicateCount = Me.NumberSet.GenerateNewValues(Me.RangeLow, Me.RangeHigh, Me.Distribution)
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True

    End Sub

    ''' <summary>
    ''' Rebuilds Items from the current groups. ExerciseIndex records each group's position, and
    ''' EditItem later uses it to find that exercise's answer-bank entry.
    ''' </summary>
    Public Overrides Sub CreateExercises()

        Items.Clear()

        Dim i As Integer
        Dim exercise As MultipleAddendsExercise

        For i = 0 To NumberSet.Groups.Count - 1
            exercise = New MultipleAddendsExercise(NumberSet.Groups(i))
            exercise.CalculateSolution()
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next

    End Sub

    ''' <summary>
    ''' Draws an index into the split Addends list for every exercise and converts that entry to an
    ''' integer. With "3|4" there are two entries, so index 0 yields 3 and index 1 yields 4. Only
    ''' ArgumentOutOfRangeException is caught; it is passed to Exceptions.Handle and Nothing is
    ''' returned.
    ''' </summary>
    Private Function GetNumberOfAddends() As Integer()
        Try
            Dim i As Integer
            Dim addends() As String
            Dim addendsIndex As Integer
            Dim addendsUpperBound As Integer
            Dim numberOfAddends() As Integer

            Dim splitter As Char = CChar("|")

            addends = Me.Addends.Split(splitter)
            addendsUpperBound = addends.Length
            ' When NumberOfExercises is zero, the bounds 0 To -1 give an empty array and the loop
            ' below does not run.
            ReDim numberOfAddends(0 To Me.NumberOfExercises - 1)

            For i = 0 To numberOfAddends.Length - 1
                addendsIndex = MyRandom.Next(0, addendsUpperBound)
                numberOfAddends(i) = CInt(addends(addendsIndex))
            Next

            Return numberOfAddends

        Catch ex As ArgumentOutOfRangeException

            Exceptions.Handle(ex)
            Return Nothing

        Finally


        End Try

    End Function

    ''' <summary>
    ''' Both branches overwrite ModifiedValue from GeneratedValue, which stays unchanged. Switching
    ''' Round off therefore restores the original values. Per the property text, rounding turns 289
    ''' into 200.
    ''' </summary>
    Public Overrides Sub SetRounding()

        Dim group As NumberGroup
        Dim number As Number

        If Round Then
            For Each group In NumberSet.Groups
                For Each number In group.Numbers
                    number.ModifiedValue = CDec(Utilities.RoundToHighestValue(number.GeneratedValue))
                    number.Rounded = True
                Next
            Next
        Else
            For Each group In NumberSet.Groups
                For Each number In group.Numbers
                    number.ModifiedValue = CDec(number.GeneratedValue)
                    number.Rounded = False
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' In currency mode every number gets 2 places and VerticalOrientation is left as it was.
    ''' Otherwise place counts come from the 100-entry array built from Decimals, at the index
    ''' returned by Utilities.GetDecimalCounter.
    ''' </summary>
    Public Overrides Sub SetDecimalPlaces()

        Dim group As NumberGroup
        Dim number As Number
        Dim placeCounter As Integer
        Dim placeArray() As Integer _
        = Utilities.GetDecimalPlaces(Me.Decimals, 100)

        If Me.Currency Then
            For Each group In NumberSet.Groups
                For Each number In group.Numbers
                    number.DecimalPlaces = 2
                Next
            Next

        Else
            If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
                For Each group In NumberSet.Groups
                    group.VerticalOrientation = True
                    ' The counter is read once per group, so all numbers in a vertical group share
                    ' one place count.
                    placeCounter = placeArray(Utilities.GetDecimalCounter)
                    For Each number In group.Numbers
                        number.DecimalPlaces = placeCounter
                    Next
                Next
            Else
                For Each group In NumberSet.Groups
                    group.VerticalOrientation = False
                    For Each number In group.Numbers
                        ' The counter is read once per number, so numbers in a horizontal group
                        ' may each get a different place count.
                        number.DecimalPlaces = placeArray(Utilities.GetDecimalCounter)
                    Next
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets padding and the currency flag, then has each Number rebuild its format. Outside
    ''' currency mode both orientation branches set padZeros to True, so padding is always on.
    ''' </summary>
    Public Overrides Sub SetFormatting()

        Dim group As NumberGroup
        Dim number As Number
        Dim padZeros As Boolean

        If Me.Currency = False Then
            If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
                padZeros = True
            Else
                padZeros = True
            End If

            For Each group In NumberSet.Groups
                For Each number In group.Numbers
                    number.DecimalPadding = padZeros
                    number.Currency = False
                    number.SetDecimalFormatting()
                Next
            Next

        Else
            ' In vertical currency layout every number is first formatted without currency, then
            ' the first number of each group is switched back. Only the top number carries the
            ' currency format, and each group needs at least one number.
            If Me.Orientation = Enumerations.OrientationEnumeration.Vertical Then
                For Each group In NumberSet.Groups
                    For Each number In group.Numbers
                        number.DecimalPadding = True
                        number.Currency = False
                        number.SetDecimalFormatting()
                    Next
                    'Reset first number of every group to currency -
                    group.Numbers(0).Currency = True
                    group.Numbers(0).SetDecimalFormatting()
                Next

            Else
                For Each group In NumberSet.Groups
                    For Each number In group.Numbers
                        number.DecimalPadding = True
                        number.Currency = True
                        number.SetDecimalFormatting()
                    Next
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the activity element, its General properties, the base class content and an Exercises
    ''' element with one child per item. The two closing calls end Exercises first and then the
    ''' activity element. Each item is cast to MultipleAddendsExercise by the loop.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        Dim exercise As MultipleAddendsExercise
        For Each exercise In Items
            writer = exercise.WriteXml(writer)
        Next

        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes the same General settings and base options as WriteElement, but no exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Write properties - 

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer

    End Function

    ''' <summary>
    ''' Reads the settings and base content, then rebuilds groups from the first Exercises
    ''' descendant. Each child element becomes a group and each of its child elements becomes a
    ''' Number. The groups are appended to NumberSet.Groups as they are read.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        'Read properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

        MyBase.ReadElement(iterator)

        'Query for root node (Exercises) -
        Dim iterator1 As XPathNodeIterator _
            = iterator.Current.SelectDescendants("Exercises", _
                                                 "http://www.zallalor.com", _
                                                 True)
        ' Positions the iterator on the first matching Exercises node; any later matches are not
        ' used.
        iterator1.MoveNext()

        'Query for child nodes of root (Exercises) -
        iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)

        'Read selected child nodes (Exercises) -
        If iterator1.Count > 0 Then
            'Iterate (Exercises) -
            While iterator1.MoveNext()
                Dim group As New NumberGroup
                Dim iterator2 As XPathNodeIterator _
                     = iterator1.Current.SelectChildren(XPathNodeType.Element)
                Dim number As Number
                'Read (Numbers in Exercises) -
                While iterator2.MoveNext()
                    number = New Number
                    ' Relies on attribute order: the first attribute is the value, parsed as a
                    ' Long with the invariant culture, and the second is the decimal place count.
                    iterator2.Current.MoveToFirstAttribute()
                    number.GeneratedValue = _
                        Long.Parse(iterator2.Current.Value, _
                                   CultureInfo.InvariantCulture)
                    iterator2.Current.MoveToNextAttribute()
                    number.DecimalPlaces = Integer.Parse(iterator2.Current.Value, _
                                                         CultureInfo.InvariantCulture)
                    group.Numbers.Add(number)
                    ' Moves the current navigator back from the attribute to the number element
                    ' before the iterator advances to the next sibling.
                    iterator2.Current.MoveToParent()
                End While
                NumberSet.Groups.Add(group)
            End While
        End If

    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions by reading only the settings and the base options.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

        If iterator Is Nothing Then Exit Sub

        'Read properties
        XmlUtilities.ReadProperties(iterator, Me, "General", "MyProperties")

        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Returns True only when the item is an exercise of this type and its Edit call succeeds. In
    ''' that case the answer-bank entry at the exercise's index is replaced with the new solution's
    ''' formatted value.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean

        If item IsNot Nothing Then

            If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                Dim exercise As MultipleAddendsExercise
                exercise = TryCast(item, MultipleAddendsExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, _
                                                    exercise.NumberGroup.Solution.FormattedValue)
                        Return True
                    End If
                End If
            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' MemberwiseClone shares reference fields with the original, so NumberSet is cloned separately
    ''' to stop the copies from sharing groups. The copy is then passed to the inherited Clone
    ''' overload that takes an activity.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim activity As MultipleAddends = CType(MemberwiseClone(), MultipleAddends)

        activity.NumberSet = CType(NumberSet.Clone(), MyMath.NumberSet)
        activity = CType(Clone(activity), MultipleAddends)

        Return activity

    End Function

End Class
