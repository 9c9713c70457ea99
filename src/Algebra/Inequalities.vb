' Generates, stores and rebuilds a set of inequality exercises, each built from one of four
' operations picked at random from the operations the user has ticked. GenerateNewData draws the
' numbers and symbols for each exercise into the value-set collection. UpdateValueSets then gives
' each value set a variable letter, and CreateExercises turns each value set into an exercise
' item. The generate path runs all three steps, and the update path skips the number draw. Opening
' a saved file only rebuilds items from the value sets that ReadElement loaded, so the value-set
' collection is the state that exercise creation, saving, reading and cloning all work from.
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Algebra
    Public Class Inequalities
        Inherits DocData.ExerciseSet

        ''' <summary>
        ''' Holds each exercise's drawn values and symbols. Items can be rebuilt from it at any time
        ''' without drawing new numbers.
        ''' </summary>
        Private m_valueSets As New MyCollections.TCollection(Of InequalitiesValueSet)
        ''' <summary>
        ''' Treated as a set of flags: GetSelectedOperationsArray tests each one with And, so
        ''' several operations can be on at once. The default turns on addition alone.
        ''' </summary>
        Private _operation As InequalitiesOperationsEnumeration = InequalitiesOperationsEnumeration.Addition
        Private _variableSide As InequalitiesVariableSideEnumeration = InequalitiesVariableSideEnumeration.LeftSide
        ''' <summary>
        ''' When False, every draw in GenerateNewData uses ranges starting at 1 or 2, so no drawn
        ''' value is negative.
        ''' </summary>
        Private _allowNegativeValues As Boolean
        ''' <summary>
        ''' One or more letters separated by "|". UpdateValueSets picks one of them at random for
        ''' each exercise.
        ''' </summary>
        Private _variableLetters As String = "x"

#Region "Properties"

        <System.ComponentModel.Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Addition", "Subtraction", "Multiplication", "Division")> _
        Property Operation() As InequalitiesOperationsEnumeration
            Get
                Return _operation
            End Get
            Set(value As InequalitiesOperationsEnumeration)
                _operation = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("Left Side", "Right Side", "Mixed")> _
        Property VariableSide() As InequalitiesVariableSideEnumeration
            Get
                Return _variableSide
            End Get
            Set(value As InequalitiesVariableSideEnumeration)
                _variableSide = value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
        <VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
        Property AllowNegativeValues() As Boolean
            Get
                Return _allowNegativeValues
            End Get
            Set(ByVal Value As Boolean)
                _allowNegativeValues = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(True)> _
        <System.ComponentModel.TypeConverter(GetType(Properties.TypeConverters.ConverterGeneric))> _
        <System.ComponentModel.Editor(GetType(Properties.Editors.EditorVariableLetters), GetType(System.Drawing.Design.UITypeEditor))> _
        Property VariableLetters() As String
            Get
                Return _variableLetters
            End Get
            Set(ByVal value As String)
                _variableLetters = value
            End Set
        End Property

        ''' <summary>
        ''' Adds the four settings to the general category that GetInitialProperties returns, before
        ''' GetFinalProperties runs. Throws ArgumentNullException when no grid is passed.
        ''' </summary>
        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If
            Dim catGeneral As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim prop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

            catGeneral = GetInitialProperties(propGrid)

            prop = propGrid.AppendProperty(catGeneral, 2, "Operations", Me, "Operation", String.Empty)
            prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            ' Gives the property one row per displayed value, so each operation's checkbox gets
            ' its own line. The variable side radio buttons below are sized the same way.
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
            ' The three settings that change which numbers are drawn are tagged
            ' ExerciseSetGenerate. The letters are tagged ExerciseSetUpdate, matching
            ' ExerciseSetUpdate below, which re-picks letters without redrawing numbers.
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Select the operations to include in the inequalities. NOTE: If no operations are selected, the activity will default to the addition operation."

            prop = propGrid.AppendProperty(catGeneral, 3, "Variable Side", Me, "VariableSide", String.Empty)
            prop.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            prop.Property.HeightMultiplier = prop.Property.Value.GetDisplayedValues.Length
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Sets the side of the inequality that the variable will be placed on."

            prop = propGrid.AppendProperty(catGeneral, 2, "Allow Negative Values", Me, "AllowNegativeValues", String.Empty)
            prop.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            prop.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
            prop.Property.Comment = "Allows negative as well as postive values in the inequalities."

            prop = propGrid.AppendProperty(catGeneral, 1, "Variable Letters", Me, "VariableLetters", String.Empty)
            prop.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
            prop.Property.Comment = "Sets the letters to represent the variables in the inequalities."

            GetFinalProperties(propGrid)

        End Sub

#End Region 'Properties

#Region "New"

        Public Sub New()
            ' ElementName is also the name of the XML element that WriteElement opens.
            Me.ElementName = "Algebra.Inequalities"
            Me.Name = "Inequalities"
            Me.Instructions.Text = "Solve."
            Me.HasAnswerBank = True
            Appearance.HasAnswerLines = False
        End Sub

#End Region 'New

#Region "Exercise Set Generate"

        ''' <summary>
        ''' The order matters. Numbers must be drawn before letters are assigned, and both must be
        ''' in the value sets before CreateExercises builds items from them. The base call runs
        ''' last, after Items is filled.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()
            GenerateNewData()
            UpdateValueSets()
            CreateExercises()
            MyBase.ExerciseSetGenerate()
        End Sub

        ''' <summary>
        ''' Keeps every drawn value and symbol, and only re-picks each letter and rebuilds the
        ''' items, so changing the letters leaves the exercises' numbers as they were.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()
            UpdateValueSets()
            CreateExercises()
            MyBase.ExerciseSetUpdate()
        End Sub

        ''' <summary>
        ''' ReadElement has filled the value sets but not Items. This rebuilds the items from the
        ''' loaded sets and then applies fonts, colours and sizes. Letters are not re-picked here.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            CreateExercises()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

#End Region 'Exercise Set Generate

#Region "Generate Exercise Data"

        ''' <summary>
        ''' For each exercise, its operation comes from a shuffled index list. The method then draws
        ''' a variable side, a symbol and a pair of values up to six times, stopping at the first
        ''' draw that IsDuplicate does not match. If all six draws are duplicates, the last one is
        ''' kept anyway and counted in DuplicateCount, which turns on ShowDuplicates.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            DuplicateCount = 0

            ' The list always has at least one entry, because GetSelectedOperationsArray falls
            ' back to addition.
            Dim selOpArray As ArrayList = GetSelectedOperationsArray()
            If selOpArray.Count = 0 Then
                Return
            End If

            ' Entry i picks exercise i's operation from selOpArray, and that operation stays the
            ' same across all of that exercise's retries.
            Dim indexArray2 As ArrayList = Utilities.GetRandomIndexArray(selOpArray.Count, NumberOfExercises)
            Dim valueSet As InequalitiesValueSet

            ' setup value sets
            m_valueSets.Clear()
            Dim operation As Integer
            Dim leftValue, rightValue As Integer
            Dim inequality As Integer
            Dim positiveLeftValue As Integer
            Dim positiveRightValue As Integer
            For i As Integer = 0 To NumberOfExercises - 1
                ' A single object is reused for every retry of this exercise, each retry
                ' overwriting its fields. Only its final state is added to the collection.
                valueSet = New InequalitiesValueSet
                For DupIndex As Integer = 0 To 5
                    ' set the operator
                    operation = CInt(selOpArray.Item(CInt(indexArray2.Item(i))))
                    valueSet.Operation = operation
                    ' ElementOrder is 0 or 1 at random for addition and subtraction, 2 for
                    ' multiplication and 3 for division. For subtraction, the answer computed
                    ' below depends on it.
                    Select Case operation
                        Case 0
                            valueSet.ElementOrder = FormWorkspace.MyRandom.Next(2)
                        Case 1
                            valueSet.ElementOrder = FormWorkspace.MyRandom.Next(2)
                        Case 2
                            valueSet.ElementOrder = 2
                        Case 3
                            valueSet.ElementOrder = 3
                    End Select
                    ' set the variable side
                    Select Case VariableSide
                        Case InequalitiesVariableSideEnumeration.LeftSide
                            valueSet.VariableSide = 0
                        Case InequalitiesVariableSideEnumeration.RightSide
                            valueSet.VariableSide = 1
                        Case InequalitiesVariableSideEnumeration.Mixed
                            ' Mixed chooses the side separately for each exercise and each retry.
                            valueSet.VariableSide = MyRandom.Next(2)
                    End Select
                    ' set the inequality symbol
                    inequality = MyRandom.Next(4)
                    valueSet.InequalitySymbol = GetInequalitySymbol(inequality)
                    valueSet.ReversedInequalitySymbol = GetReversedInequalitySymbol(inequality)
                    ' set the value ranges
                    Select Case operation
                        ' Addition: FinalValue is right minus left and the answer keeps the
                        ' symbol. For example, left 4 and right 9 give 5. A drawn zero is
                        ' replaced, by 2 on the left and -2 on the right, so neither side value is
                        ' zero.
                        Case 0
                            If AllowNegativeValues Then
                                leftValue = MyRandom.Next(-10, 10)
                                If leftValue = 0 Then
                                    leftValue = 2
                                End If
                                rightValue = MyRandom.Next(-10, 10)
                                If rightValue = 0 Then
                                    rightValue = -2
                                End If
                            Else
                                leftValue = MyRandom.Next(1, 10)
                                rightValue = MyRandom.Next(1, 10)
                            End If
                            valueSet.FinalValue = rightValue - leftValue
                            valueSet.AnswerInequalitySymbol = valueSet.InequalitySymbol
                        ' Subtraction: rightValue is drawn starting from leftValue + 1. With
                        ' ElementOrder 0 the symbol is kept, and for a positive left the answer is
                        ' right plus left, so 3 and 7 give 10. Otherwise the answer goes through
                        ' ChangePositiveToNegative and the symbol is reversed, which is the flip
                        ' needed when both sides are divided by a negative number.
                        Case 1
                            If AllowNegativeValues Then
                                leftValue = MyRandom.Next(-9, 9)
                                If leftValue = 0 Then
                                    leftValue = 2
                                End If
                            Else
                                leftValue = MyRandom.Next(1, 9)
                            End If
                            rightValue = MyRandom.Next(leftValue + 1, 10)
                            If valueSet.ElementOrder = 0 Then
                                If Utilities.IsNegative(leftValue) Then
                                    positiveLeftValue = Utilities.ChangeNegativeToPositive(leftValue)
                                    valueSet.FinalValue = rightValue - positiveLeftValue
                                    valueSet.AnswerInequalitySymbol = valueSet.InequalitySymbol
                                Else
                                    positiveLeftValue = leftValue
                                    valueSet.FinalValue = rightValue + positiveLeftValue
                                    valueSet.AnswerInequalitySymbol = valueSet.InequalitySymbol
                                End If
                            Else
                                If Utilities.IsNegative(leftValue) Then
                                    positiveLeftValue = Utilities.ChangeNegativeToPositive(leftValue)
                                    valueSet.FinalValue = Utilities.ChangePositiveToNegative(rightValue + positiveLeftValue)
                                    valueSet.AnswerInequalitySymbol = ReverseInequalitySymbol(valueSet.InequalitySymbol)
                                Else
                                    positiveLeftValue = leftValue
                                    valueSet.FinalValue = Utilities.ChangePositiveToNegative(rightValue - positiveLeftValue)
                                    valueSet.AnswerInequalitySymbol = ReverseInequalitySymbol(valueSet.InequalitySymbol)
                                End If
                            End If
                        ' Multiplication: leftValue is factor1 × factor2 and rightValue is factor1
                        ' × factor3, so both share factor1. For example, factors 2, 3 and 5 give
                        ' left 6 and right 10. factor3 is redrawn up to three times until
                        ' rightValue differs from leftValue; if all three tries match, the equal
                        ' value stays.
                        Case 2
                            Dim factor1 As Integer
                            Dim factor2 As Integer
                            If AllowNegativeValues Then
                                factor1 = MyRandom.Next(-4, 4)
                                If factor1 = 0 Then
                                    factor1 = 2
                                End If
                                factor2 = MyRandom.Next(-7, 7)
                                If factor2 = 0 Then
                                    factor2 = 3
                                End If
                            Else
                                factor1 = MyRandom.Next(1, 4)
                                factor2 = MyRandom.Next(2, 7)
                            End If
                            leftValue = factor1 * factor2
                            For j As Integer = 0 To 2
                                Dim factor3 As Integer = MyRandom.Next(2, 7)
                                rightValue = factor1 * factor3
                                If rightValue <> leftValue Then
                                    Exit For
                                End If
                            Next j
                            ' Absolute values are used, so the fraction has no sign. The sign of
                            ' leftValue only decides the answer symbol below: it is negative when
                            ' exactly one of factor1 and factor2 is negative. With 6 and 10 the
                            ' fraction starts as 10 over 6.
                            positiveLeftValue = Math.Abs(leftValue)
                            positiveRightValue = Math.Abs(rightValue)
                            Dim coefficientFraction As New Fractions.Fraction(positiveRightValue, positiveLeftValue, 0)
                            coefficientFraction.ToLowestTerms()
                            ' Depending on HasRemainder for the reduced fraction, the answer is
                            ' stored either as a whole number in FinalValue or as separate
                            ' numerator and denominator fields.
                            If Not Utilities.HasRemainder(coefficientFraction.Numerator, coefficientFraction.Denominator) Then
                                coefficientFraction.ToMixedNumber()
                                valueSet.FinalValue = coefficientFraction.CardinalNumber
                            Else
                                valueSet.FinalValueNumerator = coefficientFraction.Numerator
                                valueSet.FinalValueDenominator = coefficientFraction.Denominator
                            End If
                            If Utilities.IsNegative(leftValue) Then
                                valueSet.AnswerInequalitySymbol = ReverseInequalitySymbol(valueSet.InequalitySymbol)
                            Else
                                valueSet.AnswerInequalitySymbol = valueSet.InequalitySymbol
                            End If
                        ' Division: FinalValue is leftValue × rightValue, so 3 and 4 give 12. A
                        ' negative leftValue reverses the answer symbol, since multiplying both
                        ' sides by a negative number requires the flip. Zero draws are replaced by
                        ' 2 and -2, as in addition.
                        Case 3
                            If AllowNegativeValues Then
                                leftValue = MyRandom.Next(-9, 9)
                                If leftValue = 0 Then
                                    leftValue = 2
                                End If
                                rightValue = MyRandom.Next(-9, 9)
                                If rightValue = 0 Then
                                    rightValue = -2
                                End If
                            Else
                                leftValue = MyRandom.Next(1, 9)
                                rightValue = MyRandom.Next(1, 9)
                            End If
                            valueSet.AnswerInequalitySymbol = valueSet.InequalitySymbol
                            If Utilities.IsNegative(leftValue) Then
                                valueSet.AnswerInequalitySymbol = ReverseInequalitySymbol(valueSet.InequalitySymbol)
                                positiveLeftValue = Math.Abs(leftValue)
                                If Utilities.IsNegative(rightValue) Then
                                    positiveRightValue = Math.Abs(rightValue)
                                End If
                            End If
                            valueSet.FinalValue = leftValue * rightValue
                    End Select
                    ' Stored after every branch because IsDuplicate compares these two values.
                    valueSet.LeftSideValue = leftValue
                    valueSet.RightSideValue = rightValue
                    If Not IsDuplicate(valueSet) Then
                        Exit For
                    End If
                    ' True only when the sixth draw also matched an earlier set. That draw is
                    ' still added below.
                    If DupIndex = 5 Then
                        DuplicateCount += 1
                    End If
                Next DupIndex
                m_valueSets.Add(valueSet)
            Next i

            ' DuplicateCount was reset at the start, so the flag reflects this generation only.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If
        End Sub

        ''' <summary>
        ''' Scans the sets already added in this generation. Two sets count as the same when
        ''' operation, both side values, symbol and variable side all match, so a difference only in
        ''' ElementOrder or letter does not make a set distinct.
        ''' </summary>
        Private Function IsDuplicate(ByVal myValueSet As InequalitiesValueSet) As Boolean
            For i As Integer = 0 To m_valueSets.Count - 1
                If m_valueSets(i).LeftSideValue = myValueSet.LeftSideValue AndAlso m_valueSets(i).RightSideValue = myValueSet.RightSideValue AndAlso m_valueSets(i).Operation = myValueSet.Operation AndAlso m_valueSets(i).InequalitySymbol = myValueSet.InequalitySymbol AndAlso m_valueSets(i).VariableSide = myValueSet.VariableSide Then
                    Return True
                End If
            Next i
            Return False
        End Function

        ''' <summary>
        ''' Turns the flags into operation codes 0 to 3, in the fixed order addition, subtraction,
        ''' multiplication, division. When no flag is set it returns addition alone, matching the
        ''' note shown in the property grid.
        ''' </summary>
        Private Function GetSelectedOperationsArray() As ArrayList
            Dim myArray As New ArrayList

            If (Operation And InequalitiesOperationsEnumeration.Addition) = InequalitiesOperationsEnumeration.Addition Then
                myArray.Add(0)
            End If
            If (Operation And InequalitiesOperationsEnumeration.Subtraction) = InequalitiesOperationsEnumeration.Subtraction Then
                myArray.Add(1)
            End If
            If (Operation And InequalitiesOperationsEnumeration.Multiplication) = InequalitiesOperationsEnumeration.Multiplication Then
                myArray.Add(2)
            End If
            If (Operation And InequalitiesOperationsEnumeration.Division) = InequalitiesOperationsEnumeration.Division Then
                myArray.Add(3)
            End If
            If myArray.Count = 0 Then
                myArray.Add(0)
            End If

            Return myArray
        End Function

        ''' <summary>
        ''' Any index outside 0 to 3 gives an empty string.
        ''' </summary>
        Private Function GetInequalitySymbol(ByVal inequalityType As Integer) As String
            Dim inequalitySymbol As String = String.Empty
            Select Case inequalityType
                Case 0
                    inequalitySymbol = "<"
                Case 1
                    inequalitySymbol = "≤"
                Case 2
                    inequalitySymbol = ">"
                Case 3
                    inequalitySymbol = "≥"
            End Select
            Return inequalitySymbol
        End Function

        ''' <summary>
        ''' Uses the same index order as GetInequalitySymbol but gives the opposite direction with
        ''' the same strictness; for example, 1 gives "≥" where GetInequalitySymbol gives "≤".
        ''' </summary>
        Private Function GetReversedInequalitySymbol(ByVal inequalityType As Integer) As String
            Dim inequalitySymbol As String = String.Empty
            Select Case inequalityType
                Case 0
                    inequalitySymbol = ">"
                Case 1
                    inequalitySymbol = "≥"
                Case 2
                    inequalitySymbol = "<"
                Case 3
                    inequalitySymbol = "≤"
            End Select
            Return inequalitySymbol
        End Function

        ''' <summary>
        ''' Flips a symbol by its text rather than by index. Any other string gives an empty string.
        ''' </summary>
        Private Function ReverseInequalitySymbol(ByVal inequalitySymbol As String) As String
            Dim reversedInequalitySymbol As String = String.Empty
            Select Case inequalitySymbol
                Case "<"
                    reversedInequalitySymbol = ">"
                Case ">"
                    reversedInequalitySymbol = "<"
                Case "≤"
                    reversedInequalitySymbol = "≥"
                Case "≥"
                    reversedInequalitySymbol = "≤"
            End Select
            Return reversedInequalitySymbol
        End Function

        Private Sub UpdateValueSets()
            Dim delimChar As Char = Chr(124) 'sets the delim character to use the "|" symbol
            ' Splitting "x|y|n" gives three letters to choose from. A string with no "|" gives one
            ' entry, so every exercise gets the whole string.
            Dim variableLetterArray() As String = VariableLetters.Split(delimChar)
            Dim numberOfLetters As Integer = variableLetterArray.Length
            Dim indexNumber As Integer
            Dim variableLetter As String = String.Empty
            For Each valueSet As InequalitiesValueSet In m_valueSets
                ' Each value set gets its own random pick, so letters can differ between
                ' exercises.
                indexNumber = MyRandom.Next(numberOfLetters)
                valueSet.VariableLetter = variableLetterArray(indexNumber)
            Next
        End Sub

#End Region 'Generate Exercise Data

#Region "Create Exercises"

        ''' <summary>
        ''' Clears Items and adds one exercise per value set, in collection order. Question and
        ''' answer elements are rebuilt first so each exercise reflects the set's current letter and
        ''' values.
        ''' </summary>
        Private Sub CreateExercises()
            Me.Items.Clear()

            Dim exercise As InequalitiesExercise
            For Each valueSet As InequalitiesValueSet In m_valueSets
                valueSet.CreateQuestionElements()
                valueSet.CreateAnswerElements()
                exercise = New InequalitiesExercise(valueSet)
                Me.Items.Add(exercise)
            Next valueSet
        End Sub

#End Region 'Create Exercises

#Region "Refresh"

        ''' <summary>
        ''' The base refresh runs first, then the format and sizes of each exercise are reapplied.
        ''' </summary>
        Public Overrides Sub Refresh()
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ''' <summary>
        ''' Every exercise gets its font, colours and number in a first pass; dimensions are
        ''' calculated in a second pass, only after all formatting is applied.
        ''' </summary>
        Private Sub RefreshStructure()
            For Each exercise As InequalitiesExercise In Me.Items
                exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next
            For Each exercise As InequalitiesExercise In Me.Items
                exercise.CalculateDimensions()
            Next
        End Sub


#End Region 'Refresh

#Region "IO"

        ''' <summary>
        ''' Writes the settings, then the base class content, then a ValueSets element with one
        ''' child per value set; ReadElement reads this same layout back. Throws
        ''' ArgumentNullException when no writer is passed.
        ''' </summary>
        Public Overrides Function WriteElement(ByVal myWriter As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If myWriter Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            myWriter.WriteStartElement(ElementName, "http://www.zallalor.com")
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
            myWriter = MyBase.WriteElement(myWriter)
            ' Saving the drawn values lets a reopened file show the same exercises instead of new
            ' ones.
            myWriter.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As InequalitiesValueSet In m_valueSets
                myWriter = valueSet.WriteXml(myWriter)
            Next
            myWriter.WriteEndElement()
            myWriter.WriteEndElement()
            Return myWriter
        End Function

        ''' <summary>
        ''' Writes only the settings and base options, not the value sets, so it keeps the
        ''' configuration but not the exercises themselves.
        ''' </summary>
        Public Overrides Function WriteOptions(ByVal myWriter As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If myWriter Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
            myWriter = MyBase.WriteOptions(myWriter)
            Return myWriter
        End Function

        ''' <summary>
        ''' Reads the settings and base content, then finds the first ValueSets descendant and reads
        ''' each of its child elements into a new value set added to the collection. The collection
        ''' is not cleared first. A null iterator is ignored.
        ''' </summary>
        Public Overrides Sub ReadElement(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
            If Not myIterator Is Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me, "General")
                MyBase.ReadElement(myIterator)

                Dim valueSetsIterator As System.Xml.XPath.XPathNodeIterator = myIterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                valueSetsIterator.MoveNext()
                valueSetsIterator = valueSetsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                If valueSetsIterator.Count > 0 Then
                    Dim childIterator As System.Xml.XPath.XPathNodeIterator
                    Dim valueSet As InequalitiesValueSet
                    Do While valueSetsIterator.MoveNext
                        valueSet = New InequalitiesValueSet
                        childIterator = valueSetsIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                        valueSet.ReadXml(childIterator)
                        m_valueSets.Add(valueSet)
                    Loop
                End If
            End If
        End Sub

        Public Overrides Sub ReadOptions(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
            If Not myIterator Is Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me, "General")
                MyBase.ReadOptions(myIterator)
            End If
        End Sub

#End Region 'IO

#Region "EditItem"

        ''' <summary>
        ''' Handles only exercise items that are InequalitiesExercise. When the exercise's Edit
        ''' returns True, the answer bank entry at that exercise's index is replaced with its
        ''' formatted solution and True is returned; every other case returns False.
        ''' </summary>
        Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
            If Not item Is Nothing Then
                If item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
                    Dim exercise As InequalitiesExercise = TryCast(item, InequalitiesExercise)
                    If Not exercise Is Nothing Then
                        If exercise.Edit Then
                            AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Function

#End Region 'EditItem

#Region "EditElement1"

        ''' <summary>
        ''' This set has no set-level element to edit, so it always reports no change.
        ''' </summary>
        Public Overrides Function EditElement1() As Boolean
            Return False
        End Function

#End Region 'EditElement1

#Region "Clone"

        ''' <summary>
        ''' MemberwiseClone copies fields shallowly, so the value-set collection is replaced with
        ''' its own Clone. This keeps the copy from sharing the original's collection object. The
        ''' copy then goes through the Clone(Object) overload before being returned.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim myCopy As Inequalities = CType(MemberwiseClone(), Inequalities)
            myCopy.m_valueSets = CType(m_valueSets.Clone(), MyCollections.TCollection(Of InequalitiesValueSet))
            myCopy = CType(Clone(myCopy), Inequalities)
            Return myCopy
        End Function

#End Region 'Clone

    End Class

End Namespace
