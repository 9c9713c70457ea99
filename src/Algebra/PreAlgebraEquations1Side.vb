' Builds worksheets of one-sided pre-algebra equations. PreAlgebraEquations1Side holds the options
' shown in the property grid, draws random value sets from them and wraps each set in a
' PreAlgebraEquations1SideExercise. That exercise lays out and draws an expression label, an
' answer label and an answer line. A fresh set runs GenerateNewData, CalculateSolutions,
' CreateExercises and CreateStructure in that order. A reopened document instead rebuilds
' exercises from the value sets read by ReadElement and then formats them. Each exercise's
' ExerciseIndex equals its value set's position in ValueSets, and EditItem relies on this to
' address the answer bank.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Utilities

Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid

Namespace Algebra


    ''' <summary>
    ''' Activity that owns the option values, the generated value sets and the exercise items built
    ''' from them, and saves and restores all of these through XML.
    ''' </summary>
    Public Class PreAlgebraEquations1Side
        Inherits ZallaLor.MathResourceStudio6.DocData.ExerciseSet

#Region " Class Variables"
        ''' <summary>
        ''' One value set per exercise, in exercise order. GenerateNewData clears and refills it,
        ''' and ReadElement appends to it.
        ''' </summary>
        Private _valueSets As New TCollection(Of PreAlgebraEquations1SideValueSet)
#End Region

#Region " Properties..."


        Public ReadOnly Property ValueSets() As TCollection(Of PreAlgebraEquations1SideValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Bit flags combined from the checkbox row. GetSelectedOperations tests each bit
        ''' separately, so any combination of the six operations can be active at once.
        ''' </summary>
        Private _operations As OperationEnumerations = OperationEnumerations.Addition
        <Browsable(True)> _
        <PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division", "Multiplication and Addition", "Multiplication and Subtraction")> _
        Public Property Operations() As OperationEnumerations
            Get
                Return _operations
            End Get
            Set(ByVal value As OperationEnumerations)
                _operations = value
            End Set
        End Property

        ''' <summary>
        ''' Left and Right are copied to every value set as they are. Mixed makes each value set
        ''' draw its own side at random.
        ''' </summary>
        Private _variableSide As PreAlgebraVariableSideEnumeration = PreAlgebraVariableSideEnumeration.Left
        <Browsable(True)> _
        <PropertyValueDisplayedAs("Left", "Right", "Mixed")> _
        Public Property VariableSide() As PreAlgebraVariableSideEnumeration
            Get
                Return _variableSide
            End Get
            Set(ByVal value As PreAlgebraVariableSideEnumeration)
                _variableSide = value
            End Set
        End Property

        ''' <summary>
        ''' Upper end of the range for the random integers, limited by the validator to -999 through
        ''' 999. GenerateNewData treats it as inclusive.
        ''' </summary>
        Private _rangeHigh As Integer = 9
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
        Public Property RangeHigh() As Integer
            Get
                Return _rangeHigh
            End Get
            Set(ByVal value As Integer)
                _rangeHigh = value
            End Set
        End Property

        ''' <summary>
        ''' Lower end of the range. It may be entered above RangeHigh, because GenerateNewData
        ''' reorders the pair before drawing.
        ''' </summary>
        Private _rangeLow As Integer = 1
        <Browsable(True)> _
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)> _
        Public Property RangeLow() As Integer
            Get
                Return _rangeLow
            End Get
            Set(ByVal value As Integer)
                _rangeLow = value
            End Set
        End Property

        ''' <summary>
        ''' Chooses whether generated numbers are scaled down to tenths. In GenerateNewData a mode
        ''' value of 1 means scaled, and Mixed decides this separately for each value set.
        ''' </summary>
        Private _decimals As DecimalsEnumeration = DecimalsEnumeration.None
        <Browsable(True)> _
        <PropertyValueDisplayedAs("None", "Decimals", "Mixed")> _
        Public Property Decimals() As DecimalsEnumeration
            Get
                Return _decimals
            End Get
            Set(ByVal value As DecimalsEnumeration)
                _decimals = value
            End Set
        End Property

        ''' <summary>
        ''' Pipe-separated list of candidate letters, such as "x|y|z". CalculateSolutions splits it
        ''' and gives each value set one of the letters at random.
        ''' </summary>
        Private _variableLetters As String = "y"
        <Browsable(True)> _
        <TypeConverter(GetType(ConverterGeneric))> _
        <Editor(GetType(EditorVariableLetters), GetType(Drawing.Design.UITypeEditor))> _
        Public Property VariableLetters() As String
            Get
                Return _variableLetters
            End Get
            Set(ByVal value As String)
                _variableLetters = value
            End Set
        End Property

        ''' <summary>
        ''' Appends this activity's rows between the shared rows from GetInitialProperties and
        ''' GetFinalProperties. Every row except Variable Letters is tagged ExerciseSetGenerate.
        ''' Variable Letters is tagged ExerciseSetUpdate, which fits the fact that letters are
        ''' assigned in CalculateSolutions rather than in GenerateNewData.
        ''' </summary>
        Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim propEnum As PropertyEnumerator = Nothing
            Dim newProp As PropertyEnumerator = Nothing

            '--- general section
            propEnum = GetInitialProperties(propGrid)

            newProp = propGrid.AppendProperty(propEnum, 2, "Operations", Me, "Operations", "")
            newProp.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            newProp.Property.Value.Look = New PropertyCheckboxLook
            ' Gives the row one line per displayed choice, so the six operation labels get six
            ' checkbox lines.
            newProp.Property.HeightMultiplier = newProp.Property.Value.GetDisplayedValues().Length
            newProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            newProp.Property.Comment = "Sets the operations for the exercise set. " & _
                                       "NOTE: If no operation is selected, the activity will default to addition."

            newProp = propGrid.AppendProperty(propEnum, 1, "Variable Side", Me, "VariableSide", "")
            newProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            newProp.Property.Value.Look = New PropertyRadioButtonLook
            newProp.Property.HeightMultiplier = newProp.Property.Value.GetDisplayedValues().Length
            newProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            newProp.Property.Comment = "Sets the side the variable appears on."

            ' Builds the shared "Valid values" text with the current culture's number format, for
            ' example "-999 to 999." where the group separator is not needed.
            Dim validValues As String = _
                (-999).ToString("N0", CultureInfo.CurrentCulture) & " to " & _
                999.ToString("N0", CultureInfo.CurrentCulture) & "."
            newProp = propGrid.AppendProperty(propEnum, 1, "Number Range High", Me, "RangeHigh", "")
            newProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            newProp.Property.Comment = "Sets the high end of the number value range. " & _
                                       "Valid values: " & validValues & _
                                       " " & _
                                       "The values for minuends and dividends may be greater than the selected range."
            newProp = propGrid.AppendProperty(propEnum, 1, "Number Range Low", Me, "RangeLow", "")
            newProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            newProp.Property.Comment = "Sets the low end of the number value range. " & _
                                       "Valid values: " & validValues & _
                                       " " & _
                                       "The values for minuends and dividends may be greater than the selected range."

            newProp = propGrid.AppendProperty(propEnum, 1, "Decimals", Me, "Decimals", "")
            newProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            newProp.Property.Value.Look = New PropertyRadioButtonLook
            newProp.Property.HeightMultiplier = newProp.Property.Value.GetDisplayedValues().Length
            newProp.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            newProp.Property.Comment = "Sets whether numbers include decimal values."

            newProp = propGrid.AppendProperty(propEnum, 1, "Variable Letters", Me, "VariableLetters", "")
            newProp.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            newProp.Property.Comment = "Sets the letters to represent the variables."

            GetFinalProperties(propGrid)
        End Sub

#End Region

#Region " New "

        ''' <summary>
        ''' ElementName becomes the XML element name written by WriteElement. HasAnswerBank enables
        ''' the answer bank that EditItem updates.
        ''' </summary>
        Public Sub New()
            ElementName = "Algebra.PreAlgebraEquations1Side"
            Name = "Pre-Algebra Equations (One Side)"
            Instructions.Text = "Solve for the variable."
            HasAnswerBank = True
        End Sub
#End Region

#Region " Update Not Required..."

        ''' <summary>
        ''' The order matters. Numbers must exist before solutions and letters are computed, and
        ''' exercises wrap the finished value sets before their labels are built. The base call runs
        ''' last.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            CalculateSolutions()
            CreateExercises()
            CreateStructure()

            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Draws no new numbers: the value sets come from ReadElement. Labels must be created by
        ''' CreateStructure before RefreshStructure can fill and measure them.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            CreateStructure()

            RefreshStructure()

            MyBase.SetupAfterOpen(width)
        End Sub

        ''' <summary>
        ''' The base refresh runs first, then text, fonts and dimensions are reapplied to every
        ''' exercise.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()

            RefreshStructure()
        End Sub

#End Region

#Region " User Action Required..."

        ''' <summary>
        ''' Keeps the current numbers but reruns CalculateSolutions, which also redraws each value
        ''' set's letter from VariableLetters.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            CalculateSolutions()

            MyBase.ExerciseSetUpdate()
        End Sub

#End Region

#Region " Protected..."
        ''' <summary>
        ''' Fills _valueSets with NumberOfExercises entries. Each entry gets a random operation from
        ''' the selected list and three random integers in the ordered range, optionally scaled to
        ''' tenths. A set whose Number and Variable match an earlier set is drawn again, up to a
        ''' limit.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim rangeLowValue As Integer = RangeLow
            Dim rangeHighValue As Integer = RangeHigh
            Dim expressionCount As Integer

            Dim number As Decimal
            Dim variable As Decimal
            Dim factor As Decimal

            Dim operationList As New ArrayList

            Dim operationIndex As Integer
            Dim operation As String = String.Empty

            Dim decimalMode As Integer

            operationList = GetSelectedOperations()
            If operationList.Count = 0 Then Exit Sub

            '--- checks the minimum value and returns a value
            '    less than or equal to the high value, then
            '    swaps the two values if they are not already
            '    properly ordered
            rangeLowValue = MyMath.Utilities.CheckMinValue(rangeLowValue, rangeHighValue)

            Dim valueSet As PreAlgebraEquations1SideValueSet

            ' Starts from an empty list and a zero duplicate count, so IsDuplicate only compares
            ' against sets accepted in this run.
            _valueSets.Clear()
            DuplicateCount = 0

            '--- creates specified number of exercises
            Dim exerciseCount As Integer
            ' With NumberOfExercises at zero the loop body never runs and the list stays empty.
            For exerciseCount = 0 To NumberOfExercises - 1

                '--- a value set for each exercise
                '    random number of values and operations
                expressionCount = 0
                ' Each failed attempt raises expressionCount. At attempt 1000 the duplicate is
                ' kept and counted, the counter becomes 1001 and the loop ends, so one exercise
                ' takes at most 1001 draws.
                Do
                    valueSet = New PreAlgebraEquations1SideValueSet

                    '--- randomly selects the operation for this expression
                    operationIndex = MyRandom.Next(0, operationList.Count)
                    operation = operationList(operationIndex).ToString

                    ' The +1 lets RangeHigh itself be drawn under the exclusive upper bound. With
                    ' low 1 and high 9, each value is one of 1 through 9.
                    number = MyRandom.Next(rangeLowValue, rangeHighValue + 1)
                    variable = MyRandom.Next(rangeLowValue, rangeHighValue + 1)
                    factor = MyRandom.Next(rangeLowValue, rangeHighValue + 1)

                    If Decimals = DecimalsEnumeration.Mixed Then
                        ' Picks 0 or 1 for this value set only, so a Mixed worksheet can hold both
                        ' whole-number and tenths equations.
                        decimalMode = MyRandom.Next(0, 2)
                    Else
                        decimalMode = Decimals
                    End If

                    ' Scales all three values together. With the range 1 to 9, a drawn 7 becomes
                    ' 0.7 and the values run from 0.1 to 0.9.
                    If decimalMode = 1 Then
                        number *= 0.1
                        variable *= 0.1
                        factor *= 0.1
                    End If

                    If VariableSide = PreAlgebraVariableSideEnumeration.Mixed Then
                        ' The random 0 or 1 is stored as the side value for this one set.
                        valueSet.VariableSide = (MyRandom.Next(0, 2))
                    Else
                        valueSet.VariableSide = VariableSide
                    End If
                    ' Placeholder letter. CalculateSolutions replaces it with one drawn from
                    ' VariableLetters.
                    valueSet.VariableLetter = "y"
                    valueSet.Operation = operation
                    valueSet.Number = number
                    valueSet.Variable = variable
                    valueSet.Factor = factor

                    ' Only Number and Variable are compared, so two sets that differ only in
                    ' operation, factor or side still count as duplicates.
                    If Not IsDuplicate(valueSet) Then
                        _valueSets.Add(valueSet)
                        Exit Do
                    Else
                        If expressionCount = 1000 Then
                            _valueSets.Add(valueSet)
                            DuplicateCount += 1
                        End If
                        expressionCount += 1
                    End If
                Loop While expressionCount <= 1000
            Next

            ' Flags the activity so the duplicate count can be reported.
            If DuplicateCount > 0 Then ShowDuplicates = True
        End Sub

        ''' <summary>
        ''' Linear scan over the sets accepted so far. Because And does not short-circuit, both
        ''' comparisons are evaluated for every entry. For example, an existing set with Number 3
        ''' and Variable 5 makes any new 3 and 5 pair a duplicate.
        ''' </summary>
        Private Function IsDuplicate(ByVal valueSet As PreAlgebraEquations1SideValueSet) As Boolean
            Dim valueSetCount As Integer
            For valueSetCount = 0 To _valueSets.Count - 1
                If _valueSets(valueSetCount).Number = valueSet.Number And _
                    _valueSets(valueSetCount).Variable = valueSet.Variable Then
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Turns the Operations flags into the string keys stored in each value set's Operation.
        ''' The checks run in a fixed order, so the list order does not follow the order of the
        ''' displayed labels.
        ''' </summary>
        Private Function GetSelectedOperations() As ArrayList

            Dim selectedOperations As New ArrayList

            If (Operations And OperationEnumerations.Addition) = OperationEnumerations.Addition Then selectedOperations.Add("addition")
            If (Operations And OperationEnumerations.Division) = OperationEnumerations.Division Then selectedOperations.Add("division")
            If (Operations And OperationEnumerations.Multiplication) = OperationEnumerations.Multiplication Then selectedOperations.Add("multiplication")
            If (Operations And OperationEnumerations.MultiplicationAddition) = OperationEnumerations.MultiplicationAddition Then selectedOperations.Add("multiplicationAddition")
            If (Operations And OperationEnumerations.MultiplicationSubtraction) = OperationEnumerations.MultiplicationSubtraction Then selectedOperations.Add("multiplicationSubtraction")
            If (Operations And OperationEnumerations.Subtraction) = OperationEnumerations.Subtraction Then selectedOperations.Add("subtraction")

            ' With no flag set the list holds only "addition", so the list returned is never
            ' empty.
            If selectedOperations.Count = 0 Then selectedOperations.Add("addition")

            Return selectedOperations
        End Function

        ''' <summary>
        ''' Gives every value set a random letter from VariableLetters and then computes its
        ''' solution, so Expression and Answer reflect the chosen letter.
        ''' </summary>
        Private Sub CalculateSolutions()

            '--- calculate the solutions
            Dim delimeter As Char = CChar("|")
            ' For "a|b|c", the split gives three letters, and Next(size) returns an index from 0
            ' to 2.
            Dim abcs() As String = VariableLetters.Split(delimeter)
            Dim size As Integer = abcs.Length
            Dim randomIndex As Integer

            For Each valueSet As PreAlgebraEquations1SideValueSet In ValueSets
                randomIndex = MyRandom.Next(size)
                valueSet.VariableLetter = abcs(randomIndex)
                valueSet.CalculateSolution()
            Next

        End Sub

#End Region

#Region " Event Handlers"


        ''' <summary>
        ''' Rebuilds Items from ValueSets. ExerciseIndex records each exercise's position, which
        ''' EditItem passes to the answer bank.
        ''' </summary>
        Public Sub CreateExercises()

            Dim exerciseNumber As Integer
            Dim exercise As PreAlgebraEquations1SideExercise

            ' Existing items are dropped so the item list mirrors ValueSets one to one.
            Items.Clear()

            For exerciseNumber = 0 To ValueSets.Count - 1
                exercise = New PreAlgebraEquations1SideExercise(ValueSets.Item(exerciseNumber))
                exercise.ExerciseIndex = exerciseNumber
                Items.Add(exercise)
            Next

        End Sub

        ''' <summary>
        ''' Creates the labels and line of every exercise. This must run before RefreshStructure or
        ''' any placement call, because those look the labels up by key.
        ''' </summary>
        Public Sub CreateStructure()
            For Each exercise As Exercise In Items
                exercise.CreateStructure()
            Next
        End Sub

        ''' <summary>
        ''' The first pass sets text and fonts so the labels can measure themselves. The second pass
        ''' then computes the exercise sizes from those measurements. The currency alignment factor
        ''' is obtained once and shared by every exercise.
        ''' </summary>
        Public Sub RefreshStructure()

            Dim exercise As PreAlgebraEquations1SideExercise
            Dim currencyAlignmentFactor As Integer = AcquireCurrencyAlignmentFactor()

            '--- set the text and format to be used throughout
            '    the activity
            For Each exercise In Items
                exercise.CurrencyAlignmentFactor = currencyAlignmentFactor
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            '--- set the location of the labels and lines used
            '    for the exercise
            For Each exercise In Items
                exercise.CalculateDimensions()
                exercise.SetAnswerLineOptions(Appearance.AnswerLines)
            Next

        End Sub

#End Region

#Region " Public..."
        ''' <summary>
        ''' Reorders the value sets by a scrambled list of indices and then rebuilds the exercises
        ''' from the new order, so ExerciseIndex follows the shuffled positions.
        ''' </summary>
        Public Overrides Sub Shuffle()
            Dim valuesX As New TCollection(Of PreAlgebraEquations1SideValueSet)
            Dim exercisesX As New ItemCollection
            ' keys holds a permutation of 0 to Count - 1. For example, with keys 2, 0, 1 the third
            ' set becomes the first.
            Dim keys As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
            Dim n As Integer

            For n = 0 To ValueSets.Count - 1
                valuesX.Add(CType(ValueSets(keys(n)).Clone, PreAlgebraEquations1SideValueSet))
                exercisesX.Add(CType(Items(keys(n)).Clone, Exercise))
            Next

            ValueSets.Clear()
            Items.Clear()

            For Each groupX As PreAlgebraEquations1SideValueSet In valuesX
                ' Each set is cloned again on the way back in, so the rebuilt exercises hold fresh
                ' copies.
                ValueSets.Add(CType(groupX.Clone, PreAlgebraEquations1SideValueSet))
            Next
            CreateExercises()
            CreateStructure()

        End Sub

        ''' <summary>
        ''' Writes the General properties and the base content, then a ValueSets element with one
        ''' child per value set. ReadElement expects this same layout.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)

            '   <ValueSets>
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")

            For Each valueSet As PreAlgebraEquations1SideValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next

            writer.WriteEndElement()
            '   </ValueSets>

            writer.WriteEndElement()

            Return writer
        End Function

        ''' <summary>
        ''' Saves only the option properties and base options, without any value sets.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)
            Return writer
        End Function

        ''' <summary>
        ''' Restores the options and base state, then finds the first ValueSets descendant and reads
        ''' each of its child elements into a new value set.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal iterator As XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)

            Dim valuesIterator As XPathNodeIterator

            ' The search is namespace-qualified, so it must match the namespace used by
            ' WriteElement.
            valuesIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            valuesIterator.MoveNext()
            valuesIterator = valuesIterator.Current.SelectChildren(XPathNodeType.Element)

            '--- valuesIterator is positioned at the value
            '    display item elements in the XML element
            If valuesIterator.Count > 0 Then
                Dim valueTypeIterator As XPathNodeIterator
                Dim valueSet As PreAlgebraEquations1SideValueSet

                ' Each set is appended rather than replacing the list, so the list is expected to
                ' be empty before reading.
                While valuesIterator.MoveNext()
                    valueSet = New PreAlgebraEquations1SideValueSet
                    valueTypeIterator = valuesIterator.Current.SelectChildren(XPathNodeType.Element)
                    valueSet.ReadXml(valueTypeIterator)
                    ValueSets.Add(valueSet)
                End While
            End If

        End Sub

        Public Overrides Sub ReadOptions(ByVal iterator As XPath.XPathNodeIterator)
            If iterator Is Nothing Then
                Exit Sub
            End If

            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End Sub

        ''' <summary>
        ''' Only exercise items of this activity's type are edited. After a successful edit, the
        ''' answer bank entry at the exercise's index is replaced with its formatted solution.
        ''' </summary>
        Public Overrides Function EditItem(item As Item) As Boolean

            ' Nothing converts to False for a Boolean return.
            If item Is Nothing Then Return Nothing

            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As PreAlgebraEquations1SideExercise = TryCast(item, PreAlgebraEquations1SideExercise)
                If exercise IsNot Nothing Then
                    ' PreAlgebraEquations1SideExercise.Edit always returns False, so with these
                    ' exercises the answer bank is left as it is.
                    If exercise.Edit Then
                        AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                        Return True
                    End If
                End If
            End If

            Return False

        End Function


#End Region

#Region " IClonable Interface "

        ''' <summary>
        ''' After the memberwise copy, the value set collection is replaced with its own clone so
        ''' the two activities do not share one list. The copy then passes through the Clone
        ''' overload that takes an object.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedActivity As PreAlgebraEquations1Side
            clonedActivity = MyBase.MemberwiseClone

            clonedActivity._valueSets = CType(ValueSets.Clone, TCollection(Of PreAlgebraEquations1SideValueSet))

            clonedActivity = CType(Clone(clonedActivity), PreAlgebraEquations1Side)

            Return clonedActivity
        End Function

#End Region

    End Class


    ''' <summary>
    ''' Lays out and draws one equation: an expression label, an answer label shown only on the key,
    ''' and an answer line. The text comes from the value set it was built with.
    ''' </summary>
    Public Class PreAlgebraEquations1SideExercise
        Inherits Exercise

#Region " Variables..."
        ''' <summary>
        ''' Both collections are keyed. Other methods find the parts by the keys "expression" and
        ''' "answer".
        ''' </summary>
        Private _labels As New XLabelCollection
        Private _lines As New XLineCollection
        ''' <summary>
        ''' Replaced by the constructor's argument.
        ''' </summary>
        Private _valueSet As New PreAlgebraEquations1SideValueSet
#End Region

#Region " New "
        Public Sub New(ByVal valueSet As PreAlgebraEquations1SideValueSet)
            _valueSet = valueSet
        End Sub
#End Region

#Region " Structure Changes Require Update"


        ''' <summary>
        ''' Rebuilds the parts from scratch. The order in which labels are added, expression then
        ''' answer, sets their left-to-right order in SetLocationLeft and the width sum.
        ''' </summary>
        Public Overrides Sub CreateStructure()
            _labels.Clear()
            _lines.Clear()

            '--- label
            Dim newLabel As New XLabel
            newLabel.Alignment = StringAlignment.Center
            _labels.Add(newLabel, "expression")

            '--- label
            newLabel = New XLabel
            newLabel.Alignment = StringAlignment.Center
            _labels.Add(newLabel, "answer")

            '--- line
            Dim newLine As New XLine
            _lines.Add(newLine, "answer")

        End Sub


#End Region

#Region " Update Required..."

        '--- Appearance options
        Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color)
            ' Copies the current text from the value set into each label. The answer label is then
            ' recoloured with the key colour.
            For Each label As XLabel In _labels
                label.Font = font
                label.Color = color

                Select Case label.Key
                    Case "expression"
                        label.Text = _valueSet.Expression
                    Case "answer"
                        label.Text = _valueSet.Answer
                        label.Color = keyColor
                    Case Else
                        '--- do nothing
                End Select

                ' Measuring comes after the font and text are set, so Width and Height match what
                ' will be drawn.
                label.CalculateDimensions()
            Next

            For Each line As XLine In _lines
                line.Color = color
            Next

        End Sub

#End Region

#Region " Update Not Required..."

        ''' <summary>
        ''' Depends on the label sizes measured in RefreshStructureFormat.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidthHorizontal()
            CalculateInnerHeightHorizontal()
        End Sub


        ''' <summary>
        ''' Sums every label width. For an expression 120 wide and an answer 40 wide, InnerWidth is
        ''' 160 and OuterWidth is 160 plus the numbering area.
        ''' </summary>
        Private Sub CalculateInnerWidthHorizontal()
            Dim columnCount As Integer = 0
            Dim width As Integer = 0

            For columnCount = 0 To _labels.Count - 1
                width += _labels.Item(columnCount).Width
            Next

            InnerWidth = width
            OuterWidth = width + ExerciseNumberingAreaWidth
        End Sub

        ''' <summary>
        ''' Both labels share one row, so the expression label's height is used as the exercise
        ''' height.
        ''' </summary>
        Private Sub CalculateInnerHeightHorizontal()
            InnerHeight = _labels.Item("expression").Height
        End Sub

        '--- return width of longest answer, used in calculating 
        '    automatic answer line length
        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            ' Measured answer text width, taken from the last RefreshStructureFormat.
            Return _labels.Item("answer").Width
        End Function

#End Region

#Region " Public..."

        ''' <summary>
        ''' Places the labels side by side after the numbering area and runs the answer line from
        ''' the answer label to the right edge of the column. With left 50, a numbering width of 20
        ''' and an expression 100 wide, the answer and the line start at 170, and the line ends at
        ''' 50 plus columnWidth.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

            MyBase.SetLocationLeft(left, columnWidth)

            Dim columnLeft As Integer = left + ExerciseNumberingAreaWidth

            For Each label As XLabel In _labels
                label.Left = columnLeft
                columnLeft += label.Width
            Next

            _lines("answer").X1 = _labels.Item("answer").Left
            _lines("answer").X2 = left + columnWidth

        End Sub

        ''' <summary>
        ''' The base sets Me.Top first, and every label is aligned to it. The answer line sits on
        ''' the bottom edge of the answer label, with equal Y values so it stays horizontal.
        ''' </summary>
        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            MyBase.SetLocationTop(top)

            For Each label As XLabel In _labels
                label.Top = Me.Top
            Next

            _lines("answer").Y1 = _labels("answer").Top + _labels("answer").Height
            _lines("answer").Y2 = _labels("answer").Top + _labels("answer").Height
        End Sub

        ''' <summary>
        ''' Only the answer label carries the key colour. The expression keeps the normal colour.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
            _labels("answer").Color = keyColor
        End Sub

        ''' <summary>
        ''' Only the line keyed "answer" takes the shared answer-line settings.
        ''' </summary>
        Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
            For Each line As XLine In _lines
                Select Case line.Key
                    Case "answer"
                        line.Visible = answerLineOptions.MyAnswerLineVisibility
                        line.Color = answerLineOptions.MyAnswerLineColor
                        line.DashStyle = answerLineOptions.MyAnswerLineDashStyle
                        line.Width = answerLineOptions.MyAnswerLineWidth
                End Select
            Next

        End Sub


#End Region

#Region " Overridden..."

        '--- returns whether an exercise has been edited
        Public Overrides Function Edit() As Boolean
            ' Shows the no-editor message and reports no change, so EditItem leaves the answer
            ' bank untouched.
            ShowNoEditorMessage()
            Return False
        End Function

        '--- formatted exercise solution for the answer bank
        Public Overrides Function AcquireFormattedSolution() As String
            ' The answer bank shows the same text as the answer label.
            Return _valueSet.Answer
        End Function

#End Region

#Region " IClonable Interface "

        ''' <summary>
        ''' Shifts every label and both ends of every line by the same amount, so the layout moves
        ''' without changing shape.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)

            For Each label As XLabel In _labels
                label.Left = label.Left + leftAdjustment
            Next

            For Each line As XLine In _lines
                line.X1 = line.X1 + leftAdjustment
                line.X2 = line.X2 + leftAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft. Both Y ends move together, so the answer
        ''' line stays horizontal.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)

            For Each label As XLabel In _labels
                label.Top = label.Top + topAdjustment
            Next

            For Each line As XLine In _lines
                line.Y1 = line.Y1 + topAdjustment
                line.Y2 = line.Y2 + topAdjustment
            Next
        End Sub

        ''' <summary>
        ''' Clones the value set, labels, lines and number label, so the copy can be placed and
        ''' reformatted without moving the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim clonedExercise As PreAlgebraEquations1SideExercise

            clonedExercise = CType(MyBase.MemberwiseClone, PreAlgebraEquations1SideExercise)
            clonedExercise._valueSet = CType(_valueSet.Clone, PreAlgebraEquations1SideValueSet)
            clonedExercise._labels = CType(_labels.Clone, XLabelCollection)
            clonedExercise._lines = CType(_lines.Clone, XLineCollection)
            clonedExercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)

            Return clonedExercise
        End Function

#End Region

#Region " Draw..."

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                                  ByVal offsetLeft As Integer, _
                                  ByVal offsetTop As Integer, _
                                  ByVal zoom As Single, _
                                  ByVal myStringFormat As StringFormat, _
                                  ByVal drawKey As Boolean, _
                                  ByVal toPrinter As Boolean)

            ' The exercise number is drawn first, then the labels and the lines.
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

            '--- labels
            For Each label As XLabel In _labels
                ' The answer label appears only when drawing the key. All other labels are always
                ' drawn.
                If label.Key = "answer" Then
                    If drawKey Then
                        label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    End If
                Else
                    label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Next

            '--- lines
            For Each line As XLine In _lines
                ' Lines are drawn whenever they are visible, so the answer line also shows on the
                ' student copy.
                If line.Visible Then
                    line.Draw(graphics, offsetLeft, offsetTop, zoom)
                End If
            Next

        End Sub

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
