' Builds multiplication-box puzzles from settings edited in a property grid. ExerciseSetGenerate
' runs in a fixed order: GenerateNewData fills ValueSets, CreateExercises wraps each value set in
' one exercise, and CreateStructure builds each exercise's table. After a file is opened,
' ReadElement has already filled ValueSets, so SetupAfterOpen rebuilds the exercises from them and
' then applies formatting and sizes. ValueSets is the shared state; Items are always derived from
' it and rebuilt whenever it is replaced, as Shuffle does. The XML methods write and read the
' settings and value sets.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Interfaces
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports VisualHint.SmartPropertyGrid

Namespace Puzzles
''' <summary>
''' Exercise set whose generation settings (size, range, distribution, decimals, hidden share)
''' become one table-based exercise per value set.
''' </summary>
Public Class MultiplicationBox
    Inherits ExerciseSet

#Region " Declarations "
    ''' <summary>
    ''' Each exercise holds a reference to one entry of this collection, so Items must be rebuilt
    ''' whenever the collection is cleared or reordered.
    ''' </summary>
    Private _valueSets As New TCollection(Of MultiplicationBoxValueSet)

    ''' <summary>
    ''' The default is a 3 x 3 box; the enum is passed as an integer to Build and ApplyValues.
    ''' </summary>
    Private _boxSize As MultiplicationBoxSizeEnumeration = MultiplicationBoxSizeEnumeration.ThreeX
    ''' <summary>
    ''' The default hides about half of the values; the enum is passed as an integer to ApplyValues.
    ''' </summary>
    Private _hidden As MultiplicationBoxHiddenEnumeration = MultiplicationBoxHiddenEnumeration.Fifty

    Private _rangeHigh As Integer = 10
    Private _rangeLow As Integer = 1
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    ''' <summary>
    ''' Holds the decimal-places setting as text; the integer default is converted implicitly to the
    ''' string "0".
    ''' </summary>
    Private _decimals As String = 0

#End Region

#Region " Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of MultiplicationBoxValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs("2 x 2", "3 x 3", "4 x 4", "5 x 5")> _
    Public Property BoxSize() As MultiplicationBoxSizeEnumeration
        Get
            Return _boxSize
        End Get
        Set(ByVal value As MultiplicationBoxSizeEnumeration)
            _boxSize = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs("10%", "20%", "30%", "40%", "50%", "60%", "70%", "80%")> _
    Public Property Hidden() As MultiplicationBoxHiddenEnumeration
        Get
            Return _hidden
        End Get
        Set(ByVal value As MultiplicationBoxHiddenEnumeration)
            _hidden = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeHigh() As Integer
        Get
            Return _rangeHigh
        End Get
        Set(ByVal value As Integer)
            _rangeHigh = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
    Public Property RangeLow() As Integer
        Get
            Return _rangeLow
        End Get
        Set(ByVal value As Integer)
            _rangeLow = value
        End Set
    End Property

    <Browsable(True), _
    PropertyValueDisplayedAs("Normal", "Balanced")> _
    Public Property Distribution() As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(ByVal value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property

    <Browsable(True), _
    TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric)), _
    Editor(GetType(Properties.Editors.EditorDecimalPlaces), GetType(UITypeEditor))> _
    Public Property Decimals() As String
        Get
            Return _decimals
        End Get
        Set(ByVal value As String)
            _decimals = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Appends this puzzle's rows between the base class's initial and final rows, so the order of
    ''' the calls below is the order shown in the grid.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)

        If propGrid Is Nothing Then
            Throw New ArgumentNullException("propGrid")
        End If

        Dim propEnum As PropertyEnumerator = Nothing
        Dim newEnum As PropertyEnumerator = Nothing

        propEnum = GetInitialProperties(propGrid)

        newEnum = propGrid.AppendProperty(propEnum, 3, "Box Size", Me, "BoxSize", "")
        newEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        newEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Makes a radio-button row tall enough for every option; BoxSize has four displayed
        ' values, so its row is four lines high.
        newEnum.Property.HeightMultiplier = newEnum.Property.Value.GetDisplayedValues.Length
        ' Tags the row so that changing it is treated as needing a new exercise set to be
        ' generated.
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        newEnum.Property.Comment = "Sets the size of the addition box as number of rows by number of columns."

        ' Builds the range text from the same -999 and 999 bounds as the validator attributes,
        ' formatted for the current culture, so the help text matches the limits that are
        ' enforced.
        Dim validRange As String = (-999).ToString("N0", Globalization.CultureInfo.CurrentCulture) & " to " & (999).ToString("N0", Globalization.CultureInfo.CurrentCulture)

        newEnum = propGrid.AppendProperty(propEnum, 1, "Range High", Me, "RangeHigh", "")
        newEnum.Property.Comment = "Sets the high end of the value range. Valid values: " & validRange
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        newEnum = propGrid.AppendProperty(propEnum, 1, "Range Low", Me, "RangeLow", "")
        newEnum.Property.Comment = "Sets the low end of the value range. Valid values: " & validRange
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        newEnum = propGrid.AppendProperty(propEnum, 3, "Distribution", Me, "Distribution", "")
        newEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        newEnum.Property.Value.Look = New PropertyRadioButtonLook
        newEnum.Property.HeightMultiplier = newEnum.Property.Value.GetDisplayedValues.Length
        newEnum.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        newEnum = propGrid.AppendProperty(propEnum, 8001, "Decimals", Me, "Decimals", "")
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        newEnum.Property.Comment = "Sets the number of decimal places in the numbers."

        newEnum = propGrid.AppendProperty(propEnum, 3, "Hidden Values", Me, "Hidden", "")
        newEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        newEnum.Property.Value.Look = New PropertyRadioButtonLook
        newEnum.Property.HeightMultiplier = newEnum.Property.Value.GetDisplayedValues.Length
        newEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        newEnum.Property.Comment = "Sets the approximate percentage of values that are hidden."

        GetFinalProperties(propGrid)

    End Sub

#Region " Constructors "

    ''' <summary>
    ''' ElementName becomes the XML element name in WriteElement. The box starts as one exercise
    ''' with no answer bank.
    ''' </summary>
    Public Sub New()
        ElementName = "Puzzles.MultiplicationBox"

        Me.Name = "Multiplication Box"
        NumberOfExercises = 1
        Instructions.Text = "Solve."
        HasAnswerBank = False
    End Sub

#End Region

#Region " Methods "

#Region " New Exercise Set "

    ''' <summary>
    ''' Data must exist before exercises wrap it, and tables are built only after the exercises
    ''' exist. The base call runs last, on the finished items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()

        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()

    End Sub

#End Region

#Region " Open Exercise Set "

    ''' <summary>
    ''' Value sets have already been read, so only exercises and tables are rebuilt here. Formatting
    ''' and dimensions are set before the base class lays out the set at the given width.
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

#End Region

#Region " Data Generation "

    ''' <summary>
    ''' For each exercise, makes up to 51 attempts (counter 0 through 50) to build a value set that
    ''' matches no earlier one. If attempt 50 is still a duplicate, it is kept anyway and counted.
    ''' Then counter becomes 51 and the loop ends.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As MultiplicationBoxValueSet

        Dim dataRangeLow As Integer = RangeLow
        Dim dataRangeHigh As Integer = RangeHigh

        ' The low bound goes through CheckMinValue against the high bound before any table uses
        ' it.
        dataRangeLow = MyMath.Utilities.CheckMinValue(dataRangeLow, dataRangeHigh)

        ' Earlier sets and the duplicate count are discarded, so the count reflects only this run.
        ValueSets.Clear()
        Me.DuplicateCount = 0

        Dim counter As Integer

        For exerciseNumber As Integer = 0 To Me.NumberOfExercises - 1

            counter = 0

            Do

                valueSet = New MultiplicationBoxValueSet()

                valueSet.BoxSize = CInt(BoxSize)
                ' Build, fill and solve must happen in this order: the table is sized first,
                ' values and hidden cells go into it, and answers are computed from the filled
                ' values.
                valueSet.ValuesTable.Build(CInt(BoxSize))
                valueSet.ValuesTable.ApplyValues(dataRangeLow, dataRangeHigh, CInt(Hidden), Me.MyRandom, Distribution, Decimals)
                valueSet.ValuesTable.CalculateAnswers()

                ' A unique set ends the attempts for this exercise at once.
                If Not IsDuplicate(valueSet) Then
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    If counter = 50 Then
                        ValueSets.Add(valueSet)
                        Me.DuplicateCount += 1
                    End If
                End If

                counter += 1

            Loop While counter <= 50

        Next

        ' ShowDuplicates is only ever switched on here; a run with no duplicates leaves its
        ' earlier value unchanged.
        If Me.DuplicateCount > 0 Then
            ShowDuplicates = True
        End If

    End Sub

    ''' <summary>
    ''' A candidate is a duplicate when every cell Value matches, index by index, the cells of any
    ''' stored set. With no stored sets the result is False. The loop indexes the candidate by the
    ''' stored set's cell count, so both must have the same size, which holds within one run because
    ''' all sets use BoxSize.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As MultiplicationBoxValueSet) As Boolean

        For counterSets As Integer = 0 To ValueSets.Count - 1

            Dim allEqual As Boolean = True

            For counterItems As Integer = 0 To ValueSets(counterSets).ValuesTable.Cells.Count - 1
                If ValueSets(counterSets).ValuesTable.Cells(counterItems).Value <> valueSet.ValuesTable.Cells(counterItems).Value Then
                    allEqual = False
                    Exit For
                End If
            Next

            If allEqual Then
                Return True
            End If

        Next

        Return False

    End Function

#End Region

#Region " Exercise & Exercise Set Structure "

    ''' <summary>
    ''' Items are replaced, not merged. ExerciseIndex records each exercise's position in ValueSets,
    ''' and EditItem uses that position to update the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Me.Items.Clear()

        Dim exercise As MultiplicationBoxExercise

        For counter As Integer = 0 To ValueSets.Count - 1
            exercise = New MultiplicationBoxExercise(ValueSets(counter))
            exercise.ExerciseIndex = counter
            Me.Items.Add(exercise)
        Next

    End Sub

    Public Sub CreateStructure()

        ' Each exercise builds its table from the ValuesTable of the value set it wraps.
        For Each exercise As Exercise In Me.Items
            exercise.CreateStructure()
        Next

    End Sub

    Public Sub RefreshStructure()

        ' Fonts, colours and numbering are applied to every exercise first. Dimensions are then
        ' computed in a separate pass, because CalculateDimensions reads the table's height and
        ' width.
        For Each exercise As MultiplicationBoxExercise In Me.Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        For Each exercise As MultiplicationBoxExercise In Me.Items
            exercise.CalculateDimensions()
        Next

    End Sub

#End Region

#Region " Editing "

    ''' <summary>
    ''' GetScrambledIntegers gives a permutation of the indices. For example, with three sets and
    ''' the order 2,0,1, the third set becomes first. Exercises are then recreated from the
    ''' reordered sets, so ExerciseIndex follows the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()

        Dim shuffledValueSets As New TCollection(Of MultiplicationBoxValueSet)
        Dim exercises As New ItemCollection

        Dim scrambledNumbers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        For cnt As Integer = 0 To Me.ValueSets.Count - 1
            shuffledValueSets.Add(DirectCast(Me.ValueSets(scrambledNumbers(cnt)).Clone(), MultiplicationBoxValueSet))
            exercises.Add(DirectCast(Me.Items(scrambledNumbers(cnt)).Clone(), Exercise))
        Next

        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each valueSet As MultiplicationBoxValueSet In shuffledValueSets
            ' The stored value sets are clones of the shuffled copies, so they share no references
            ' with the sets before the shuffle.
            Me.ValueSets.Add(DirectCast(valueSet.Clone(), MultiplicationBoxValueSet))
        Next

        Me.CreateExercises()
        Me.CreateStructure()

    End Sub

#End Region

#Region " XML "

    ''' <summary>
    ''' Writes this set's settings, then the base content, then a ValueSets wrapper with one child
    ''' per value set. ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter

        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer)

        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

        For Each table As MultiplicationBoxValueSet In ValueSets
            writer = table.WriteXml(writer)
        Next

        writer.WriteEndElement()

        writer.WriteEndElement()

        Return writer

    End Function

    ''' <summary>
    ''' Writes the settings only, without value sets, as the options counterpart of WriteElement.
    ''' </summary>
    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then
            Throw New ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Reads the settings, the base content, and then each child element of the first ValueSets
    ''' descendant as one value set. Sets are appended, so the collection is expected to be empty,
    ''' as it is in a new instance.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)

        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)


            ' Selects the ValueSets wrapper written by WriteElement in the same namespace;
            ' MoveNext positions the iterator on its first match.
            Dim itValueSets As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            itValueSets.MoveNext()

            itValueSets = itValueSets.Current.SelectChildren(XPathNodeType.Element)

            If itValueSets.Count > 0 Then

                Dim valueSet As MultiplicationBoxValueSet
                Dim itChildren As XPathNodeIterator

                While itValueSets.MoveNext()

                    valueSet = New MultiplicationBoxValueSet
                    ' Each value set reads its own element children.
                    itChildren = itValueSets.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(itChildren)
                    ValueSets.Add(valueSet)

                End While

            End If

        End If

    End Sub

    ''' <summary>
    ''' Counterpart of WriteOptions: restores the settings without touching ValueSets.
    ''' </summary>
    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when a MultiplicationBoxExercise reports a successful edit; the answer
    ''' bank entry at that exercise's index is then replaced with its formatted solution. The Edit
    ''' shown below shows a message and returns False, so with it this method returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As MultiplicationBoxExercise = TryCast(item, MultiplicationBoxExercise)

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
    ''' MemberwiseClone would leave both objects sharing one ValueSets collection. The copy gets its
    ''' own collection from ValueSets.Clone, and the base class then finishes the copy.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim exerciseSet As MultiplicationBox = DirectCast(Me.MemberwiseClone(), MultiplicationBox)
        exerciseSet._valueSets = DirectCast(Me.ValueSets.Clone(), TCollection(Of MultiplicationBoxValueSet))

        exerciseSet = DirectCast(MyBase.Clone(exerciseSet), MultiplicationBox)

        Return exerciseSet

    End Function

#End Region

End Class
''' <summary>
''' One puzzle. It builds a table from its value set's ValuesTable and forwards formatting, layout
''' and drawing to that table, placed to the right of the exercise number.
''' </summary>
Public Class MultiplicationBoxExercise
    Inherits Exercise

#Region " Declarations "

    Private _table As New MultiplicationBoxTable
    ''' <summary>
    ''' The constructor replaces this default, so the exercise holds the same value set object that
    ''' the parent's ValueSets holds.
    ''' </summary>
    Private _valueSet As New MultiplicationBoxValueSet

#End Region

#Region " Constructors "

    Public Sub New(ByVal valueSet As MultiplicationBoxValueSet)

        _valueSet = valueSet

    End Sub

#End Region

    Public Overrides Sub CreateStructure()
        _table.Build(_valueSet.ValuesTable)
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Drawing.Font, ByVal color As Drawing.Color, ByVal keyColor As Drawing.Color)
        _table.Refresh(font, color, keyColor)
    End Sub

    Public Overrides Sub CalculateDimensions()

        InnerHeight = _table.Height
        InnerWidth = _table.Width
        ' The outer width adds the numbering area to the table width; a 120-wide table with a
        ' 30-wide numbering area gives 150.
        OuterWidth = _table.Width + ExerciseNumberingAreaWidth

    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        ' The table starts just after the numbering area, so the number and the table do not
        ' overlap.
        _table.SetLocationLeft(left + ExerciseNumberingAreaWidth)

    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)

        MyBase.SetLocationTop(top)
        ' Uses Me.Top after the base call has set it, so the table lines up with the exercise.
        _table.SetLocationTop(Me.Top)

    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Drawing.Color)

        _table.RefreshKeyColor(keyColor)

    End Sub

    Public Overrides Function Edit() As Boolean

        Utilities.ShowNoEditorMessage()
        Return False

    End Function

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        _table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        _table.AdjustLocationTop(topAdjustment)
    End Sub

    ''' <summary>
    ''' The value set, table and number label are cloned, so drawing or moving the copy does not
    ''' change the original.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim exercise As MultiplicationBoxExercise = DirectCast(Me.MemberwiseClone(), MultiplicationBoxExercise)

        exercise._valueSet = DirectCast(_valueSet.Clone, MultiplicationBoxValueSet)
        exercise._table = DirectCast(_table.Clone, MultiplicationBoxTable)
        exercise.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, XLabel)

        Return exercise

    End Function

    Public Overrides Sub Draw(graphics As Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)

        ' The number and the table take the same offsets and zoom, because each already stores its
        ' own absolute position.
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        _table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

    End Sub

    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter

        Return Nothing
    End Function

End Class
''' <summary>
''' Holds an integer value, its text form and a Boolean Answer flag.
''' </summary>
Public Class MultiplicationBoxItem

#Region " Declarations "

    Private _numericValue As Integer
    Private _stringValue As String
    Private _answer As Boolean

#End Region

#Region " Properties "

    Public Property NumericValue() As Integer
        Get
            Return _numericValue
        End Get
        Set(ByVal value As Integer)
            _numericValue = value
            ' Setting NumericValue overwrites StringValue with its text. To keep a custom
            ' StringValue, set it after NumericValue; setting StringValue leaves NumericValue
            ' unchanged.
            _stringValue = value
        End Set
    End Property

    Public Property StringValue() As String
        Get
            Return _stringValue
        End Get
        Set(ByVal value As String)
            _stringValue = value
        End Set
    End Property

    Public Property Answer() As Boolean
        Get
            Return _answer
        End Get
        Set(ByVal value As Boolean)
            _answer = value
        End Set
    End Property

#End Region

#Region " Methods "

#End Region

End Class
End Namespace
