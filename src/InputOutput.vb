' Generates and lays out input/output table exercises, where each generated table has four rows
' that share one randomly chosen operation and one second value, so every input relates to its
' output by a single rule. GenerateNewData draws rows from the configured value ranges and
' operation flags into ValueSets. CreateExercises wraps each value set in an InputOutputExercise,
' CreateStructure builds each exercise's table, and RefreshStructure applies the font, colors,
' width and sizing. Items are derived from ValueSets, so data changes go into ValueSets and are
' followed by CreateExercises and CreateStructure. XML reading and writing persist the settings
' and the value sets, not the exercises.
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Configurations
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports VisualHint

Public Class InputOutput
    Inherits ExerciseSet

#Region "Local Variable Declarations"
    ''' <summary>
    ''' Source data for the exercises, one value set per exercise in display order; Items is rebuilt
    ''' from this collection rather than kept in step by hand.
    ''' </summary>
    Friend Property ValueSets As TCollection(Of InputOutputValueSet) = New TCollection(Of InputOutputValueSet)
    ''' <summary>
    ''' Read as bit flags by GetSelectedOperationArray, so one stored value can select several
    ''' operations at once.
    ''' </summary>
    Private _operation As InputOutputOperationEnumerations = InputOutputOperationEnumerations.Addition
    ''' <summary>
    ''' The low and high ends of each range pass through CheckMinValue before use, so a low value
    ''' set above the high one is handled there rather than in the setters.
    ''' </summary>
    Private _firstValueRangeHigh As Integer = 10
    Private _firstValueRangeLow As Integer = 1
    Private _secondValueRangeHigh As Integer = 10
    Private _secondValueRangeLow As Integer = 1
    Private _tableCompletion As Boolean = True
    ''' <summary>
    ''' Passed unchanged to each table's Refresh; the grid text describes it in hundredths of an
    ''' inch, so 180 would be 1.8 inches.
    ''' </summary>
    Private _tableWidth As Integer = 180
    Private _headerColor As Color = Color.LightSteelBlue
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Defaults for a new set: three exercises, no answer bank, and the instruction text students
    ''' see above the tables.
    ''' </summary>
    Public Sub New()
        ElementName = "InputOutput"
        Name = "Input Output"
        Instructions.Text = "Fill in the empty blanks. Write a rule to represent the relationship between input and output."
        HasAnswerBank = False
        NumberOfExercises = 3
    End Sub
#End Region

#Region "Properties"
    <Browsable(True), PropertyValueDisplayedAs({"Addition", "Subtraction", "Multiplication", "Division"})>
    Public Property Operation As InputOutputOperationEnumerations
        Get
            Return _operation
        End Get
        Set(value As InputOutputOperationEnumerations)
            _operation = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property FirstValueRangeHigh As Integer
        Get
            Return _firstValueRangeHigh
        End Get

        Set(value As Integer)
            _firstValueRangeHigh = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property FirstValueRangeLow As Integer
        Get
            Return _firstValueRangeLow
        End Get

        Set(value As Integer)
            _firstValueRangeLow = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property SecondValueRangeHigh As Integer
        Get
            Return _secondValueRangeHigh
        End Get

        Set(value As Integer)
            _secondValueRangeHigh = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property SecondValueRangeLow As Integer
        Get
            Return _secondValueRangeLow
        End Get

        Set(value As Integer)
            _secondValueRangeLow = value
        End Set
    End Property

    <Browsable(True), PropertyValueDisplayedAs({"", ""})>
    Public Property TableCompletion As Boolean
        Get
            Return _tableCompletion
        End Get

        Set(value As Boolean)
            _tableCompletion = value
        End Set
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 100, 300)>
    Public Property TableWidth As Integer
        Get
            Return _tableWidth
        End Get

        Set(value As Integer)
            _tableWidth = value
        End Set
    End Property

    <Browsable(True)>
    <Editor(GetType(EditorColor), GetType(Drawing.Design.UITypeEditor))>
    <ForceEditor()>
    Public Property HeaderColor As Color
        Get
            Return _headerColor
        End Get
        Set(value As Color)
            _headerColor = value
        End Set
    End Property

#End Region

#Region "Display"

    ''' <summary>
    ''' Builds the property grid page: the shared leading properties, then this type's operation,
    ''' value-range and table groups, then the shared trailing properties.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim property1 As PropertyEnumerator = Nothing
        Dim subCategory As PropertyEnumerator = Nothing

        ' First get the initial properties for a math exercise.
        property1 = GetInitialProperties(propGrid)

        ' Operation and both value ranges are tagged ExerciseSetGenerate because they feed
        ' GenerateNewData. The table settings further down are tagged Refresh because only
        ' RefreshStructure reads them.
        subCategory = propGrid.AppendProperty(property1, 2, "Operation", Me, "Operation", "")
        subCategory.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        subCategory.Property.Value.Look = New PropertyCheckboxLook
        ' Sets the row height to the number of displayed values, so each of the four operation
        ' checkboxes gets its own line.
        subCategory.Property.HeightMultiplier = subCategory.Property.Value.GetDisplayedValues.Length
        subCategory.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        subCategory.Property.Comment = "Sets the active operations. NOTE: If no operations are selected, the activity will default to the addition operation."

        Dim property2 As PropertyEnumerator = Nothing
        subCategory = propGrid.AppendSubCategory(property1, 1, "First Value")
        property2 = propGrid.AppendProperty(subCategory, 1, "Range High", Me, "FirstValueRangeHigh", "")
        property2.Property.Comment = "Sets the high end of the value range. Valid values: -999 to 999."
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        property2 = propGrid.AppendProperty(subCategory, 1, "Range Low", Me, "FirstValueRangeLow", "")
        property2.Property.Comment = "Sets the low end of the value range. Valid values: -999 to 999."
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        subCategory = propGrid.AppendSubCategory(property1, 1, "Second Value")
        property2 = propGrid.AppendProperty(subCategory, 1, "Range High", Me, "SecondValueRangeHigh", "")
        property2.Property.Comment = "Sets the high end of the value range. Valid values: -999 to 999."
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        property2 = propGrid.AppendProperty(subCategory, 1, "Range Low", Me, "SecondValueRangeLow", "")
        property2.Property.Comment = "Sets the low end of the value range. Valid values: -999 to 999."
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        subCategory = propGrid.AppendSubCategory(property1, 1, "Table")
        property2 = propGrid.AppendProperty(subCategory, 2, "Table Completion", Me, "TableCompletion", "")
        property2.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        property2.Property.Value.Look = New PropertyCheckboxLook
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        property2.Property.Comment = "Sets whether the input output table must be completed by the student."
        property2 = propGrid.AppendProperty(subCategory, 5, "Width", Me, "TableWidth", "")
        property2.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        property2.Property.Comment = "Sets the width of each match-up exercise in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 100 to 300"
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        property2 = propGrid.AppendProperty(subCategory, 1, "Header Color", Me, "HeaderColor", "")
        property2.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
        property2.Property.Comment = "The background color of the table header. Press the ellipsis button to display the color selection dialog."

        GetFinalProperties(propGrid)
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' The order matters: new value sets first, then exercises built from them, then their tables.
    ''' Only after that does the base class see the changed Items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        ' Updates the child exercise set property tag for the Items collection changes.
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After loading, ValueSets has been filled by ReadElement but Items has not, so the exercises
    ''' and tables are rebuilt and formatted before the base class applies the page width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, then every table is reformatted with the current appearance and
    ''' table settings.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Replaces every value set. For each exercise, up to 101 attempts are made to produce a set
    ''' that IsDuplicate does not flag. Each attempt picks a random operation from the selected
    ''' ones.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As InputOutputValueSet
        ' Get the currently selected operations.
        Dim operations As New ArrayList
        operations = GetSelectedOperationArray()
        If operations.Count = 0 Then Exit Sub
        ValueSets.Clear()
        ' Counts exercises that had to be accepted as duplicates. A non-zero count sets
        ' ShowDuplicates at the end.
        DuplicateCount = 0

        Dim index As Integer
        Dim selectedOperation As InputOutputOperationEnumeration
        For i = 0 To NumberOfExercises - 1
            valueSet = New InputOutputValueSet
            ' Pick a random operation from the list.
            For j = 0 To 100
                index = MyRandom.Next(0, operations.Count)
                selectedOperation = CInt(operations(index))
                ' Now get the values for the operations
                valueSet.InputOutputValues = GetOperationValuesCollection(selectedOperation)
                If Not IsDuplicate(valueSet) Then
                    ValueSets.Add(valueSet)
                    Exit For
                Else
                    ' If we have tried 100 times and still can't get a unique set, go ahead and add it and increment duplicate count.
                    If j = 100 Then
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
            Next
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Builds one four-row table for a single operation. Every row shares input2, which is drawn
    ''' once per attempt. Each row gets up to 51 draws to differ from the rows already added. If a
    ''' row still repeats, it is added anyway and the whole table is redrawn with a new input2, for
    ''' up to six attempts in total.
    ''' </summary>
    Private Function GetOperationValuesCollection(inputOperation As InputOutputOperationEnumeration) As TCollection(Of InputOutputValue)
        Dim operationValues As New TCollection(Of InputOutputValue)
        Dim operationValue As InputOutputValue

        Dim firstRangeLow As Integer = FirstValueRangeLow
        Dim firstRangeHigh As Integer = FirstValueRangeHigh
        Dim secondRangeLow As Integer = SecondValueRangeLow
        Dim secondRangeHigh As Integer = SecondValueRangeHigh
        ' Local copies keep the properties unchanged while the low ends are passed through
        ' CheckMinValue against their high ends.
        firstRangeLow = MyMath.Utilities.CheckMinValue(firstRangeLow, firstRangeHigh)
        secondRangeLow = MyMath.Utilities.CheckMinValue(secondRangeLow, secondRangeHigh)

        Dim input1 As Integer
        Dim input2 As Integer
        Dim output As Integer

        Dim duplicate As Boolean
        For i = 0 To 5
            operationValues.Clear()
            ' First generate the second value.
            input2 = MyRandom.Next(secondRangeLow, secondRangeHigh + 1)
            ' Set the duplicate to false.
            duplicate = False
            ' Now generate the first value.
            For j = 0 To 3
                ' Each pass through this loop adds exactly one row, either a unique one or, on the
                ' 51st draw, a repeated one.
                For k = 0 To 50
                    operationValue = New InputOutputValue
                    Select Case inputOperation
                        Case InputOutputOperationEnumeration.Addition
                            input1 = MyRandom.Next(firstRangeLow, firstRangeHigh + 1)
                            output = input1 + input2
                        Case InputOutputOperationEnumeration.Subtraction
                            ' Up to 101 draws look for input1 at least input2, so the difference
                            ' is not negative. If none succeeds, the last draw is kept and the
                            ' output can be negative.
                            For l = 0 To 100
                                input1 = MyRandom.Next(firstRangeLow, firstRangeHigh + 1)
                                If input1 >= input2 Then Exit For
                            Next
                            output = input1 - input2
                        Case InputOutputOperationEnumeration.Multiplication
                            input1 = MyRandom.Next(firstRangeLow, firstRangeHigh + 1)
                            output = input1 * input2
                        Case InputOutputOperationEnumeration.Division
                            input1 = MyRandom.Next(firstRangeLow, firstRangeHigh + 1)
                            ' A zero divisor becomes 1, as in quick facts, so no table divides by 0.
                            If input2 = 0 Then input2 = 1
                            ' The drawn value becomes the quotient and input1 becomes the
                            ' dividend. For example, a draw of 7 with input2 of 3 stores Input1
                            ' 21, Input2 3 and Output 7, so the division always comes out even. A
                            ' divisor changed from 0 to 1 stays 1 for the table's remaining rows.
                            output = input1
                            input1 = (input1 * input2)
                    End Select
                    operationValue.Input1 = input1
                    operationValue.Input2 = input2
                    operationValue.Output = output
                    operationValue.Operation = inputOperation
                    ' Check for duplicate.
                    If Not IsDuplicate(operationValue, operationValues) Then
                        ' Not a duplicate.
                        operationValues.Add(operationValue)
                        duplicate = False
                        Exit For
                    Else
                        If k = 50 Then
                            ' Duplicate found. If 50th time then just add it anyway.
                            operationValues.Add(operationValue)
                            ' Marks the table as containing a repeat so that the outer loop tries
                            ' again with a new second value.
                            duplicate = True
                            Exit For
                        End If
                    End If
                Next
            Next
            ' A table without the flag ends the loop. After the sixth attempt the last table is
            ' returned as it stands.
            If Not duplicate Then
                Exit For
            Else
                ' If we have tried 5 time to get a set of unique values, we give up and leave.
                If i = 5 Then
                    Exit For
                End If
            End If
        Next

        Return operationValues
    End Function

    ''' <summary>
    ''' Two rows are equal only when operation, both inputs and output all match. The check runs
    ''' only against the rows of the table being built.
    ''' </summary>
    Private Function IsDuplicate(opValues As InputOutputValue, opValuesCollection As TCollection(Of InputOutputValue)) As Boolean
        For i = 0 To opValuesCollection.Count - 1
            If opValuesCollection(i).Input1 = opValues.Input1 AndAlso opValuesCollection(i).Input2 = opValues.Input2 AndAlso opValuesCollection(i).Operation = opValues.Operation AndAlso opValuesCollection(i).Output = opValues.Output Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Compares a new set against every stored set position by position, over the first four rows.
    ''' A match at any single position counts as a duplicate. For example, two sets that both begin
    ''' with 3 + 4 = 7 are flagged even if their other rows differ. Each set must therefore hold at
    ''' least four values.
    ''' </summary>
    Private Function IsDuplicate(valueSet As InputOutputValueSet) As Boolean
        Dim valueSetCollection As TCollection(Of InputOutputValue)

        ' Compare value sets
        For r = 0 To ValueSets.Count - 1
            valueSetCollection = ValueSets(r).InputOutputValues
            ' Compare value sets
            For i = 0 To 3
                If valueSetCollection(i).Operation = valueSet.InputOutputValues(i).Operation AndAlso valueSetCollection(i).Input1 = valueSet.InputOutputValues(i).Input1 AndAlso valueSetCollection(i).Input2 = valueSet.InputOutputValues(i).Input2 AndAlso valueSetCollection(i).Output = valueSet.InputOutputValues(i).Output Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Decodes the Operation flags: 1 is addition, 2 subtraction, 4 multiplication and 8 division.
    ''' Each Select lists every value from 0 to 15 with that bit set. For example, 5 yields addition
    ''' and multiplication, and 12 yields multiplication and division. A value with none of these
    ''' bits falls back to addition alone.
    ''' </summary>
    Private Function GetSelectedOperationArray() As ArrayList
        Dim operationArray As New ArrayList

        Dim operationFlags As Integer = Me.Operation
        Select Case operationFlags
            Case 1, 3, 5, 7, 9, 11, 13, 15 : operationArray.Add(InputOutputOperationEnumeration.Addition)
        End Select
        Select Case operationFlags
            Case 2, 3, 6, 7, 10, 11, 14, 15 : operationArray.Add(InputOutputOperationEnumeration.Subtraction)
        End Select
        Select Case operationFlags
            Case 4, 5, 6, 7, 12, 13, 14, 15 : operationArray.Add(InputOutputOperationEnumeration.Multiplication)
        End Select
        Select Case operationFlags
            Case 8, 9, 10, 11, 12, 13, 14, 15 : operationArray.Add(InputOutputOperationEnumeration.Division)
        End Select

        ' If no array is returned then the default values is add.
        If operationArray.Count = 0 Then
            operationArray.Add(InputOutputOperationEnumeration.Addition)
        End If

        Return operationArray
    End Function

    ''' <summary>
    ''' Rebuilds Items from ValueSets, one exercise per set. ExerciseIndex matches the set's
    ''' position in ValueSets.
    ''' </summary>
    Public Sub CreateExercises()
        ' Clear any cached exercises
        Items.Clear()
        Dim exercise As InputOutputExercise
        For i As Integer = 0 To ValueSets.Count - 1
            exercise = New InputOutputExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Builds each exercise's table from its value set. Formatting and sizing are left to
    ''' RefreshStructure.
    ''' </summary>
    Public Sub CreateStructure()
        For Each exerciseItem As Exercise In Items
            exerciseItem.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' The first pass reformats every table and exercise number. Dimensions and answer lines are
    ''' set in a second pass because CalculateDimensions reads each table's Height and Width, which
    ''' the new font and width determine.
    ''' </summary>
    Public Sub RefreshStructure()
        For Each exercise As InputOutputExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, Me.TableCompletion, Me.TableWidth, HeaderColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As InputOutputExercise In Items
            exercise.CalculateDimensions()
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Reorders the exercises by rebuilding ValueSets in a scrambled order and then regenerating
    ''' Items and their tables from it.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambledValueSets As New TCollection(Of InputOutputValueSet)
        Dim exercises As New ItemCollection

        ' The returned integers are used as indices into ValueSets, one per position, to choose
        ' the new order.
        Dim scrambledIntegers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For i As Integer = 0 To ValueSets.Count - 1
            scrambledValueSets.Add(ValueSets(scrambledIntegers(i)).Clone)
            exercises.Add(Items(scrambledIntegers(i)).Clone)
        Next

        ValueSets.Clear()
        Items.Clear()

        ' ValueSets is refilled with clones of the scrambled clones, so the new sets share no
        ' objects with the old collection.
        For Each valueSet As InputOutputValueSet In scrambledValueSets
            Me.ValueSets.Add(valueSet.Clone)
        Next

        CreateExercises()
        CreateStructure()
    End Sub


#End Region

#Region "XML"
    ''' <summary>
    ''' Writes this set as one element: the general properties, then the base content, then a
    ''' ValueSets child holding each value set in order. ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        ' Write the child items from the ItemCollection.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As InputOutputValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Writes only the settings, general properties and the base options, without any generated
    ''' values.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the settings and base content, then finds the first ValueSets descendant and reads
    ''' each of its element children as one value set. The element children of each set are handed
    ''' to ReadXml. Sets are appended, and Items is built from them later by SetupAfterOpen.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator)

        Dim iterator1 As XPathNodeIterator
        ' Now read in the child items from the ItemCollection.
        iterator1 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iterator1.MoveNext()
        iterator1 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        ' With no child elements, ValueSets is left as it is.
        If iterator1.Count > 0 Then
            While iterator1.MoveNext()
                Dim valueSet As New InputOutputValueSet
                Dim iterator2 As XPathNodeIterator = iterator1.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(iterator2)
                ValueSets.Add(valueSet)
            End While
        End If
    End Sub

    ''' <summary>
    ''' Mirrors WriteOptions: only the general properties and base options are read, and ValueSets
    ''' is left untouched.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadOptions(iterator)

    End Sub
#End Region

#Region "Item Methods"
    ''' <summary>
    ''' Returns True only for an input/output exercise whose Edit reports a change. Since
    ''' InputOutputExercise.Edit shows a message and returns False, these exercises are not edited
    ''' here.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item Is Nothing Then Return False

        If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim ioExercise As InputOutputExercise = TryCast(item, InputOutputExercise)
            If ioExercise IsNot Nothing Then
                If ioExercise.Edit Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function
#End Region

#Region "ICloneable"
    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so ValueSets is replaced with its own clone to keep
    ''' the copy from sharing the collection. The inherited Clone overload is then applied to the
    ''' copy.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newInputOutput As InputOutput = MemberwiseClone()

        ' Copy each of the collections.
        newInputOutput.ValueSets = ValueSets.Clone

        ' Copy the object collection.
        newInputOutput = Clone(newInputOutput)

        Return newInputOutput
    End Function

#End Region

End Class

''' <summary>
''' One exercise on the page: an exercise number plus an InputOutputTable filled from one value set.
''' The outer exercise positions and sizes the table, and the table draws the rows.
''' </summary>
Public Class InputOutputExercise
    Inherits Exercise

    Private m_table As New InputOutputTable
    Private m_ValueSet As New InputOutputValueSet

    Public Sub New(valueSet As InputOutputValueSet)
        m_ValueSet = valueSet
    End Sub

    ''' <summary>
    ''' The table is built before the values are applied, and is built again on every call.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_table.Build()
        m_table.ApplyItems(m_ValueSet.InputOutputValues)
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, tableCompletion As Boolean, tableWidth As Integer, headerColor As Color)

        ' With no font set, a 12-point sans-serif font is used so the table can still be laid out.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)

        m_table.Refresh(font, color, keyColor, tableCompletion, tableWidth, headerColor)

    End Sub

    ''' <summary>
    ''' The inner size is the table's own size. The outer width adds the numbering area to the left,
    ''' so a 180-wide table with a 30-wide numbering area gives an OuterWidth of 210.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        InnerHeight = m_table.Height
        InnerWidth = m_table.Width
        OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' The table starts right of the numbering area, matching the extra width counted in
        ' CalculateDimensions.
        m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        ' Uses Me.Top after the base call has set it, so the table and the exercise share the same
        ' top edge.
        m_table.SetLocationTop(Me.Top)
    End Sub

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        m_table.RefreshKeyColor(keyColor)
    End Sub

    Public Overrides Sub SetAnswerLineOptions(answerLineOptions As AnswerLineProperties)
        m_table.SetAnswerLineOptions(answerLineOptions)
    End Sub

    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_table.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' Clones the value set, table and exercise number, so the copy can be positioned and redrawn
    ''' without moving the original's table.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newInputOutputExercise As InputOutputExercise = MemberwiseClone()

        newInputOutputExercise.m_ValueSet = m_ValueSet.Clone
        newInputOutputExercise.m_table = m_table.Clone
        newInputOutputExercise.ExerciseNumber = ExerciseNumber.Clone

        Return newInputOutputExercise
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                              myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' The exercise number and the table draw with the same offsets and zoom, so they scale
        ' together.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function

End Class
