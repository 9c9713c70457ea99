' Builds and manages a worksheet section of "complete the equivalent fractions" exercises.
' EquivalentFractions keeps one value set per exercise, fills them with random base fractions and
' their equivalents, applies the chosen hidden-value mode, and wraps each set in an
' EquivalentFractionsExercise that lays out and draws it. Generation runs in a fixed order: new
' data, hidden values, exercises, structure, then base-class work. After a file is opened,
' ReadElement has already filled the value sets, so only exercises and layout are rebuilt. Each
' exercise holds the same value set object that sits in ValueSets, so edits made through an
' exercise also change the stored data.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.DocData.ExerciseSubForms
Imports ZallaLor.MathResourceStudio6.EquivalentFractionsValueSet
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports VisualHint
Imports VisualHint.SmartPropertyGrid


Namespace Fractions
Public Class EquivalentFractions
    Inherits ExerciseSet

#Region "VARIABLES"
    ''' <summary>
    ''' One value set per exercise. The exercises built by CreateExercises hold these same objects,
    ''' and XML reading and writing go through this collection.
    ''' </summary>
    Private _valueSets As New TCollection(Of EquivalentFractionsValueSet)

    Private _equivalentFractions As NumberOfFractionsEnumeration = NumberOfFractionsEnumeration.One
    Private _hiddenValues As HiddenValuesEnumeration = HiddenValuesEnumeration.Numerators
    ''' <summary>
    ''' Pipe-separated list of allowed denominators, passed as text to the random array helper in
    ''' GenerateNewData.
    ''' </summary>
    Private _denominators As String = "3|4|5|6|8"
#End Region

#Region "PROPERTIES"
    Public ReadOnly Property ValueSets() As TCollection(Of EquivalentFractionsValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <ComponentModel.Browsable(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("1 Fraction", "2 Fractions", "3 Fractions")>
    Public Property NumberOfEquivalentFractions() As NumberOfFractionsEnumeration
        Get
            Return _equivalentFractions
        End Get
        Set(ByVal value As NumberOfFractionsEnumeration)
            _equivalentFractions = value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <SmartPropertyGrid.PropertyValueDisplayedAs("Numerators", "Denominators", "Mixed")>
    Public Property HiddenValues() As HiddenValuesEnumeration
        Get
            Return _hiddenValues
        End Get
        Set(ByVal value As HiddenValuesEnumeration)
            _hiddenValues = value
        End Set
    End Property

    <ComponentModel.Browsable(True)>
    <ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))>
    <ComponentModel.Editor(GetType(Properties.Editors.EditorDenominators), GetType(Drawing.Design.UITypeEditor))>
    Public Property Denominators() As String
        Get
            Return _denominators
        End Get
        Set(ByVal value As String)
            _denominators = value
        End Set
    End Property

    ''' <summary>
    ''' Adds the three options of this section between the shared initial and final property groups.
    ''' Equivalent Fractions and Denominators are tagged ExerciseSetGenerate, while Hidden Values is
    ''' tagged ExerciseSetUpdate, matching the lighter ExerciseSetUpdate path below that only
    ''' reapplies hidden values.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim initialEnumerator As SmartPropertyGrid.PropertyEnumerator = Nothing 

        Dim penum As SmartPropertyGrid.PropertyEnumerator = Nothing

        initialEnumerator = GetInitialProperties(propGrid)

        penum = propGrid.AppendProperty(initialEnumerator, 3, "Equivalent Fractions", Me, "NumberOfEquivalentFractions", "")
        penum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        penum.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
        ' Makes the row as tall as the number of choices (three here), so every radio button is
        ' visible.
        penum.Property.HeightMultiplier = penum.Property.Value.GetDisplayedValues.Length
        penum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        penum.Property.Comment = "Sets the number of equivalent fractions in each exercise."

        penum = propGrid.AppendProperty(initialEnumerator, 3, "Hidden Values", Me, "HiddenValues", "")
        penum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        penum.Property.Value.Look = New SmartPropertyGrid.PropertyRadioButtonLook
        penum.Property.HeightMultiplier = penum.Property.Value.GetDisplayedValues.Length
        penum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        penum.Property.Comment = "Determines which values are hidden."

        penum = propGrid.AppendProperty(initialEnumerator, 1, "Denominators", Me, "Denominators", "")
        penum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        penum.Property.Comment = "Sets the possible denominator values."

        GetFinalProperties(propGrid)
    End Sub
#End Region

#Region "PUBLIC METHODS"
    Public Sub New()
        MyBase.new()
        ElementName = "Fractions.EquivalentFractions"
        Name = "Equivalent Fractions"
        Instructions.Text = "Complete the equivalent fractions."
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Order matters: exercises are built from ValueSets, so the value sets must be generated and
    ''' given their hidden flags before CreateExercises runs, and structure objects must exist
    ''' before the base class works with them.
    ''' </summary>
    Public Overloads Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        UpdateValueSets()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Reapplies only the hidden-value mode to the existing sets, so the numbers in each exercise
    ''' stay as they are.
    ''' </summary>
    Public Overloads Overrides Sub ExerciseSetUpdate()
        UpdateValueSets()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' ValueSets are already loaded from the file at this point, so exercises and their display
    ''' labels are rebuilt from them and formatted before the base class finishes setup.
    ''' </summary>
    Public Overloads Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises sets, each built from a random base fraction. A
    ''' candidate set is rejected when every fraction matches an earlier set at the same position.
    ''' After 1000 rejected tries, the duplicate is kept and counted instead, so the loop always
    ''' ends.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim denominatorValues As Integer()
        Dim denominator As Integer
        Dim numerator As Integer
        Dim cardinalNumber As Integer
        Dim fraction As Fraction
        Dim answerSet As EquivalentFractionsValueSet
        Dim duplicate As Boolean
        Dim duplicateCounter As Integer
        Dim repeat As Boolean

        'Get list of denominators
        denominatorValues = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)

        'clear collections
        ValueSets.Clear()
        ' DuplicateCount is reset for each generation, so ShowDuplicates reflects only this run.
        DuplicateCount = 0

        'create value sets
        For i = 0 To NumberOfExercises - 1
            duplicateCounter = 0
            Do
                'get denominator and cardinal number
                denominator = denominatorValues(MyMath.Utilities.GetRandomCounter200)
                numerator = MyRandom.Next(1, denominator)
                cardinalNumber = 0
                fraction = New Fraction(numerator, denominator, cardinalNumber)

                'create new answer set and add data
                answerSet = New EquivalentFractionsValueSet()
                answerSet.BaseFraction = fraction.Clone
                answerSet.NumberOfEquivalents = NumberOfEquivalentFractions

                ' Builds the equivalent fractions from the base fraction and NumberOfEquivalents;
                ' the duplicate check below compares these fractions.
                answerSet.AddEquivalents()

                'check for repeat
                For j = 0 To i - 1
                    duplicate = True
                    For k = 0 To answerSet.Fractions.Count - 1
                        If answerSet.Fractions(k) <> ValueSets(j).Fractions(k) Then
                            duplicate = False
                            Exit For
                        End If
                    Next
                    If duplicate Then
                        'this value set is a duplicate of an existing value set
                        repeat = True
                        Exit For
                    Else
                        repeat = False
                    End If
                Next

                'value set added
                If Not repeat Then
                    ' A clone is stored, so the working candidate is not shared with the
                    ' collection.
                    ValueSets.Add(DirectCast(answerSet.Clone, EquivalentFractionsValueSet))
                    Exit Do
                End If

                'process for repeats
                If duplicateCounter = 1000 Then
                    'repeat
                    ValueSets.Add(DirectCast(answerSet.Clone, EquivalentFractionsValueSet))
                    ' Reached only on the 1001st try (counter = 1000). The counter then becomes
                    ' 1001, which fails the Loop While test and moves on to the next exercise.
                    DuplicateCount += 1
                End If
                duplicateCounter += 1
            Loop While duplicateCounter <= 1000
        Next

        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Pushes the set-level HiddenValues mode into each value set, which then marks which
    ''' numerators or denominators are hidden.
    ''' </summary>
    Private Sub UpdateValueSets()
        For Each valueSet As EquivalentFractionsValueSet In ValueSets
            valueSet.HiddenValues = HiddenValues
            valueSet.SetHiddenValues()
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Items with one exercise per value set. ExerciseIndex records the position that
    ''' EditItem later uses to update the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Dim exercise As EquivalentFractionsExercise

        'clear items
        Items.Clear()

        'create exercises
        For i = 0 To ValueSets.Count - 1

            exercise = New EquivalentFractionsExercise(ValueSets(i))
            exercise.ExerciseIndex = i

            Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Expects every item to be an EquivalentFractionsExercise, as CreateExercises produces.
    ''' </summary>
    Private Sub CreateStructure()
        For Each exercise As EquivalentFractionsExercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Formatting must come before SetAnswerLines and CalculateDimensions, because label widths
    ''' depend on the fonts and text applied here.
    ''' </summary>
    Private Sub RefreshStructure()
        Dim font As Font = Appearance.MyFont
        Dim fontSize As Single
        Dim reducedFont As Font
        Dim exercise As EquivalentFractionsExercise

        'create fonts
        fontSize = CSng((font.Size * 0.7))
        ' The reduced font is 70% of the main font size: for example, 12 pt gives 8.4 pt. It is
        ' passed to each fraction label for its smaller parts.
        reducedFont = New Font(font.FontFamily, fontSize, font.Style)

        For Each exercise In Items
            'refresh structure format
            exercise.RefreshStructureFormat(font, reducedFont, Appearance.MyColor, Appearance.MyKeyColor)

            'refresh exercise number
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next

        'set answer lines
        SetAnswerLines()

        'calculate structure dimensions
        For Each exercise In Items
            exercise.CalculateDimensions()
        Next

        'dispose
        reducedFont.Dispose()
    End Sub

    ''' <summary>
    ''' Gives every exercise the same answer line width, the widest answer label in the set: widths
    ''' 30, 45 and 38 give 45 for all three.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim exercise As ZallaLor.MathResourceStudio6.Items.Exercise
        Dim maxWidth As Integer
        Dim sWidth As Integer

        'get maxWidth
        For Each exercise In Items
            sWidth = exercise.AcquireAnswerLabelWidth
            If sWidth > maxWidth Then maxWidth = sWidth
        Next

        'set answer lines
        For Each exercise In Items
            exercise.AnswerLineWidth = maxWidth
        Next
    End Sub

    ''' <summary>
    ''' Reorders clones of the value sets with GetScrambledIntegers indices, then rebuilds the
    ''' exercises from the new order, so ExerciseIndex and numbering follow the shuffled positions.
    ''' </summary>
    Public Overloads Overrides Sub Shuffle()

        Dim newValueSets As New TCollection(Of EquivalentFractionsValueSet)
        Dim newEquivalentFractionsExercises As New ItemCollection

        Dim shuffleIndices As TCollection(Of Integer) = ZallaLor.MathResourceStudio6.MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        For i = 0 To ValueSets.Count - 1
            newValueSets.Add(DirectCast(ValueSets(shuffleIndices(i)).Clone, EquivalentFractionsValueSet))
            newEquivalentFractionsExercises.Add(DirectCast(Items(shuffleIndices(i)).Clone, Exercise))
        Next

        'clear all values
        ValueSets.Clear()
        Items.Clear()

        'fill with shuffled values
        For Each ss In newValueSets
            ' The sets in the shuffled list are cloned once more as they are put back into
            ' ValueSets.
            ValueSets.Add(DirectCast(ss.Clone, EquivalentFractionsValueSet))
        Next

        CreateExercises()
        CreateStructure()


    End Sub
#End Region

#Region "LOAD METHODS FOR XMLTEXTWRITER"
    ''' <summary>
    ''' Writes this section's element: general properties, then base-class content, then a ValueSets
    ''' wrapper with each value set's own XML. ReadElement expects this same layout. A null writer
    ''' throws ArgumentNullException.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            With writer
                .WriteStartElement(ElementName, "http://www.zallalor.com")
                writer = XmlUtilities.WriteProperties(writer, Me, "General")

                writer = MyBase.WriteElement(writer)

                .WriteStartElement("ValueSets", "http://www.zallalor.com")
                For Each valueSet As EquivalentFractionsValueSet In ValueSets
                    writer = valueSet.WriteXml(writer)
                Next
                .WriteEndElement()

                .WriteEndElement()
            End With
        Else
            Throw New ArgumentNullException("writer")
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Writes only the option properties, with no value sets. An InvalidOperationException is
    ''' passed to Exceptions.Handle, and the writer is returned anyway.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        Try
            If writer IsNot Nothing Then
                With writer
                    writer = XmlUtilities.WriteProperties(writer, Me, "General")
                    writer = MyBase.WriteOptions(writer)
                End With
            Else
                Throw New ArgumentNullException("writer")
            End If
            Return writer
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
            Return writer
        End Try
    End Function
#End Region

#Region "READ METHODS FOR XPATHNAVIGATOR"
    ''' <summary>
    ''' Reads properties and base content, then finds the first ValueSets descendant and turns each
    ''' of its child elements into a new value set built from that child's own elements. A null
    ''' iterator is ignored.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadElement(iterator)

            Dim valueSetIterator As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            Dim valueIterator As XPathNodeIterator
            Dim valueSet As EquivalentFractionsValueSet
            ' MoveNext positions the iterator on the ValueSets element before Current is used.
            valueSetIterator.MoveNext()
            valueSetIterator = valueSetIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
            If valueSetIterator.Count > 0 Then
                Do While valueSetIterator.MoveNext
                    valueSet = New EquivalentFractionsValueSet()
                    valueIterator = valueSetIterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)
                    valueSet.ReadXml(valueIterator)
                    ValueSets.Add(valueSet)

                Loop
            End If

        End If
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then

            XmlUtilities.ReadProperties(iterator, Me, "General")

            MyBase.ReadOptions(iterator)

        End If
    End Sub
#End Region

#Region "EDIT MEHTHODS"
    ''' <summary>
    ''' Returns True only for an EquivalentFractionsExercise whose editor was confirmed. The answer
    ''' bank entry at that exercise's index is then replaced with its new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As ZallaLor.MathResourceStudio6.Items.Item) As Boolean
        Dim exercise As EquivalentFractionsExercise


        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                exercise = TryCast(item, EquivalentFractionsExercise)
                If exercise IsNot Nothing Then
                    If exercise.Edit() Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
#End Region

#Region "CLONE"
    ''' <summary>
    ''' Starts from a member-wise copy and gives it its own cloned ValueSets collection, then hands
    ''' it to the base Clone overload to finish.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim es As EquivalentFractions

        es = DirectCast(MyBase.MemberWiseClone, EquivalentFractions)
        es._valueSets = DirectCast(ValueSets.Clone, TCollection(Of EquivalentFractionsValueSet))

        Return Clone(es)
    End Function
#End Region

End Class

''' <summary>
''' One exercise row: the fractions of a value set drawn left to right, with an equivalence symbol
''' between each pair. For n fractions there are n−1 symbol labels, and _labels(i) sits between
''' fraction i and fraction i+1.
''' </summary>
Public Class EquivalentFractionsExercise
    Inherits ZallaLor.MathResourceStudio6.Items.Exercise

#Region "VARIABLES"
    Private _labels As New XLabelCollection()
    Private DisplayFractions As New TCollection(Of XFractionLabel)
    ''' <summary>
    ''' The constructor replaces this default with the value set passed in, which is the object held
    ''' in ValueSets.
    ''' </summary>
    Friend Property ValueSet As New EquivalentFractionsValueSet
#End Region

#Region "CONSTRUCTOR"
    Public Sub New(ByVal valueSet As EquivalentFractionsValueSet)
        Me.ValueSet = valueSet
    End Sub
#End Region

#Region "PUBLIC METHODS"
    ''' <summary>
    ''' Creates one fraction label per fraction and one symbol label for each gap, then copies the
    ''' values in. Must run before UpdateValues or the layout methods, which index these lists by
    ''' fraction position.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Dim fraction As XFractionLabel
        Dim label As XLabel

        _labels.Clear()
        DisplayFractions.Clear()

        For i = 0 To ValueSet.Fractions.Count - 1
            'create new fraction label
            fraction = New XFractionLabel()
            DisplayFractions.Add(fraction)

            If i < ValueSet.Fractions.Count - 1 Then
                'last fraction not equated to anything
                label = New XLabel()
                _labels.Add(label)
            End If
        Next

        'update values
        UpdateValues(ValueSet)

    End Sub

    ''' <summary>
    ''' Copies numerator, denominator and cardinal part of each fraction into the display label at
    ''' the same index. Assumes DisplayFractions has at least as many entries as the value set.
    ''' </summary>
    Public Sub UpdateValues(ByVal valueSet As EquivalentFractionsValueSet)
        Dim fraction As Fraction
        Dim numerator As Integer
        Dim denominator As Integer
        Dim cardinalNumber As Integer

        For i = 0 To valueSet.Fractions.Count - 1
            fraction = valueSet.Fractions(i)
            numerator = fraction.Numerator
            denominator = fraction.Denominator
            cardinalNumber = fraction.CardinalNumber
            DisplayFractions(i).SetValues(numerator, denominator, cardinalNumber)
        Next
    End Sub

    ''' <summary>
    ''' Applies fonts and colors, copies each fraction's hidden numerator and denominator flags onto
    ''' its label, and sets every symbol label to the equivalence symbol in the main font.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        Dim label As XLabel

        'process labels
        For Each df As XFractionLabel In DisplayFractions
            df.Update(font, reducedFont, color, keyColor)
        Next


        'set hidden values
        For i = 0 To ValueSet.Fractions.Count - 1
            DisplayFractions(i).HideDenominator = ValueSet.Fractions(i).HiddenDenominator
            DisplayFractions(i).HideNumerator = ValueSet.Fractions(i).HiddenNumerator
        Next

        'equated value
        For Each label In _labels
            label.Text = My.Resources.SymbolEquivalent
            label.Font = font
            label.Alignment = StringAlignment.Center
            label.Color = color
        Next
    End Sub

    ''' <summary>
    ''' Child sizes are computed first, because the inner width and height below are built from
    ''' them.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        For Each df As XFractionLabel In DisplayFractions
            df.CalculateDimensions()
        Next
        For Each label As XLabel In _labels
            label.CalculateDimensions()
        Next

        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Adds 2 at the start, then 2 plus the width of each fraction and 2 plus the width of each
    ''' symbol label. Two fractions 20 and 22 wide with a symbol 10 wide give 2+22+12+24 = 60. The
    ''' numbering area is added only to OuterWidth.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim totalWidth As Integer

        totalWidth += 2

        For i = 0 To DisplayFractions.Count - 1
            totalWidth += 2
            totalWidth += DisplayFractions(i).Width

            If i < DisplayFractions.Count - 1 Then
                totalWidth += 2
                totalWidth += _labels(i).Width
            End If
        Next

        InnerWidth = totalWidth
        OuterWidth = totalWidth + ExerciseNumberingAreaWidth
    End Sub

    ''' <summary>
    ''' Height comes from the first fraction alone, so at least one fraction must exist.
    ''' </summary>
    Private Sub CalculateInnerHeightHorizontal()
        InnerHeight = DisplayFractions(0).Height
    End Sub

    ''' <summary>
    ''' Places items left to right after the numbering area plus 4. With left 100 and numbering
    ''' width 30, fraction 0 (width 20) starts at 134, the symbol at 156, and a symbol 10 wide puts
    ''' the next fraction at 166.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        Dim end_ As Integer

        MyBase.SetLocationLeft(left, columnWidth)

        end_ = left
        end_ += ExerciseNumberingAreaWidth + 4

        'set locations
        For i = 0 To DisplayFractions.Count - 1
            DisplayFractions(i).SetHorizontalLeft(end_)
            end_ += DisplayFractions(i).Width + 2

            If i < DisplayFractions.Count - 1 Then
                _labels(i).Left = end_
                end_ += _labels(i).Width
            End If
        Next


    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)

        MyBase.SetLocationTop(top)

        For i = 0 To DisplayFractions.Count - 1
            DisplayFractions(i).SetLocationTop(top)
            If i < DisplayFractions.Count - 1 Then
                ' Centers the symbol on the fraction to its left. With top 50, fraction height 40
                ' and label height 16: 50 + 20 − 8 = 62.
                Dim labelTop As Integer = top + DisplayFractions(i).Height \ 2 - _labels(i).Height \ 2
                _labels(i).Top = labelTop
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves every child by the same amount as the base exercise, so the row stays aligned without
    ''' a full relayout.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)

        For Each f As XFractionLabel In DisplayFractions
            f.AdjustLocationLeft(leftAdjustment)
        Next

        For Each label As XLabel In _labels
            label.Left += leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)

        For Each f As XFractionLabel In DisplayFractions
            f.AdjustLocationTop(topAdjustment)
        Next

        For Each label As XLabel In _labels
            label.Top += topAdjustment
        Next
    End Sub

    ''' <summary>
    ''' Only fraction labels get the key color; symbol labels keep the plain color set in
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        For Each fraction As XFractionLabel In DisplayFractions
            fraction.KeyColor = keyColor
        Next
    End Sub

    ''' <summary>
    ''' Draws the exercise number, then the fractions, then the symbols, each with the same offset,
    ''' zoom and key settings.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each fraction In DisplayFractions
            fraction.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next

        For Each label As XLabel In _labels
            label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String

        Return ValueSet.AcquireFormattedSolution

    End Function

    ''' <summary>
    ''' Opens the editor on the current base fraction. On OK, the equivalents and hidden flags are
    ''' rebuilt from the new base, the display values are refreshed, and the solution is
    ''' recalculated before returning True. Cancel changes nothing and returns False.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New EquivalentFractionsEditor

        With editor
            .GroupBox1.Text = ExerciseNumber.Text
            .Setup(ValueSet.BaseFraction)
            If .ShowDialog = DialogResult.OK Then
                ValueSet.BaseFraction = .AcquireEditedValues
                'update value set data
                ValueSet.AddEquivalents()
                ValueSet.SetHiddenValues()

                UpdateValues(ValueSet)
                CalculateSolution()
                Return True
            Else
                Return False
            End If
        End With
        End Using

    End Function

    ''' <summary>
    ''' Copies the object member by member, then gives the copy its own lists: each fraction label
    ''' is cloned into a new collection, and the symbol labels and exercise number are cloned as
    ''' well.
    ''' </summary>
    Public Overloads Overrides Function Clone() As Object
        Dim eq As EquivalentFractionsExercise
        Dim fractions As New TCollection(Of XFractionLabel)

        eq = DirectCast(MyBase.MemberWiseClone, EquivalentFractionsExercise)
        For Each fraction As XFractionLabel In DisplayFractions
            fractions.Add(DirectCast(fraction.Clone, XFractionLabel))
        Next

        eq.DisplayFractions = fractions

        eq._labels = DirectCast(_labels.Clone, XLabelCollection)
        eq.ExerciseNumber = CType(ExerciseNumber.Clone, Components.XLabel)

        Return eq
    End Function
#End Region

#Region "MISSING OVERRIDES FOR XMLTEXTWRITER READER"
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
#End Region

End Class
End Namespace
