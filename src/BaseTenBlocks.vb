' Builds a worksheet of number exercises. BaseTenBlocks draws random integers between RangeLow and
' RangeHigh, keeping them distinct where it can, and stores each one in a value set. Each value
' set holds the number as question text and, as the answer, the string Utilities.ConvertToRoman
' returns for it. CreateExercises then wraps every value set in a BaseTenBlocksExercise for
' layout, so an exercise's index matches its value set's position. WriteElement and ReadElement
' persist the options and each value set. Editing an exercise rewrites its value set and pushes
' the new answer into the answer bank at that index.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

#Region " Base Ten Blocks "
Public Class BaseTenBlocks : Inherits GeneralOperations

#Region " Fields and their Properties "
    ''' <summary>
    ''' Holds one value set per exercise, in exercise order; CreateExercises and WriteElement both
    ''' follow this order, and Clone gives each copy its own collection.
    ''' </summary>
    Private _valueSets As New TCollection(Of BaseTenBlocksValueSet)
    Public ReadOnly Property ValueSets As TCollection(Of BaseTenBlocksValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Upper bound handed to the value generator; with RangeLow it fixes how many distinct values
    ''' exist, and when that count is below NumberOfExercises some exercises must repeat a value.
    ''' </summary>
    Private _rangeHigh As Integer = 99
    <Browsable(True),
    PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property RangeHigh As Integer
        Get
            Return _rangeHigh
        End Get
        Set(value As Integer)
            _rangeHigh = value
        End Set
    End Property

    Private _rangeLow As Integer = 1
    <Browsable(True),
    PropertyValidator(GetType(PropertyValidatorMinMax), 1, 9999)>
    Public Property RangeLow As Integer
        Get
            Return _rangeLow
        End Get
        Set(value As Integer)
            _rangeLow = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to GetDistributedRandomInteger for every draw; the attribute shows its two members as
    ''' Normal and Balanced in the grid.
    ''' </summary>
    Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
    <Browsable(True),
    PropertyValueDisplayedAs("Normal", "Balanced")>
    Public Property Distribution As DistributionEnumeration
        Get
            Return _distribution
        End Get
        Set(value As DistributionEnumeration)
            _distribution = value
        End Set
    End Property
#End Region

#Region " Property Sheet "
    ''' <summary>
    ''' Adds this exercise type's options between the shared secondary and final property groups, so
    ''' the call order decides where they appear in the grid; each option is tagged
    ''' ExerciseSetGenerate.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

        Dim secondary As PropertyEnumerator = Nothing
        Dim final As PropertyEnumerator = Nothing
        secondary = GetSecondaryProperties(propGrid)

        'Range: High
        Dim rangeLimits As String = (1).ToString("N0", CultureInfo.CurrentCulture) & " to " & (4999).ToString("N0", CultureInfo.CurrentCulture)
        final = propGrid.AppendProperty(secondary, 1, "Range High", Me, NameOf(RangeHigh), "")
        final.Property.Comment = "Sets the high end of the value range. Valid values: " & rangeLimits
        final.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Range: Low
        final = propGrid.AppendProperty(secondary, 1, "Range Low", Me, NameOf(RangeLow), "")
        final.Property.Comment = "Sets the low end of the value range. Valid values: " & rangeLimits
        final.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        'Distribution
        final = propGrid.AppendProperty(secondary, 3, "Distribution", Me, NameOf(Distribution), "")
        final.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        final.Property.Value.Look = New PropertyRadioButtonLook()
        ' Sizes the row by the number of displayed values, two here, so each radio button gets its
        ' own line.
        final.Property.HeightMultiplier = final.Property.Value.GetDisplayedValues.Length
        final.Property.Comment = "Determines whether numbers have a normal or balanced distribution of values across the selected range."
        final.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub
#End Region

#Region " Constructors "
    ''' <summary>
    ''' ElementName becomes the XML element WriteElement opens, and HasAnswerBank turns on the
    ''' answer bank that EditItem updates.
    ''' </summary>
    Public Sub New()
        ElementName = "BaseTenBlocks"
        Name = "Base Ten Blocks"
        Instructions.Text = "Provide the values of the blocks."
        HasAnswerBank = True
    End Sub
#End Region

#Region " Method: Generate Values, Questions, Answers "
    ''' <summary>
    ''' Values must exist before questions and answers are set, because SetQuestionsAnswers reads
    ''' every NumericValue.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        GenerateValues()
        SetQuestionsAnswers()
    End Sub

    ''' <summary>
    ''' Solutions are recalculated before the base update; the exercise's CalculateSolution is empty
    ''' here because answers are already filled in when values are generated or edited.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Draws NumberOfExercises values, redrawing each one until it differs from every value already
    ''' taken. On the 1001st draw for an exercise the candidate is accepted even if it matches, and
    ''' it is counted as a duplicate. Example: range 1 to 5 with 8 exercises, when every draw falls
    ''' inside the range, allows at most 5 distinct values. At least 3 exercises therefore take a
    ''' duplicate, DuplicateCount is at least 3 and ShowDuplicates is set.
    ''' </summary>
    Private Sub GenerateValues()
        Dim newValue As BaseTenBlocksValueSet
        Dim candidate As Integer
        Dim lowRange As Integer = RangeLow
        Dim highRange As Integer = RangeHigh
        lowRange = myMath.Utilities.CheckMinValue(lowRange, highRange)
        Dim catches As Integer
        Dim foundMatch As Boolean

        ' Clearing ValueSets and DuplicateCount makes each generation start from scratch; rangeSet
        ' is built once and reused for every draw.
        Dim rangeSet As TCollection(Of DigitRange) = Utilities.SetRanges(lowRange, highRange)
        ValueSets.Clear()
        DuplicateCount = 0

        For cntr As Integer = 0 To NumberOfExercises - 1
            catches = 0
            Do
                candidate = Utilities.GetDistributedRandomInteger(lowRange, highRange, Distribution, rangeSet)
                ' Compares only against values accepted for earlier exercises; for the first
                ' exercise this loop is empty and foundMatch keeps its initial False.
                For cntr2 As Integer = 0 To cntr - 1
                    If candidate = ValueSets(cntr2).NumericValue Then
                        foundMatch = True
                        Exit For
                    Else
                        foundMatch = False
                    End If
                Next

                If foundMatch = False Then
                    newValue = New BaseTenBlocksValueSet With {.NumericValue = candidate}
                    ValueSets.Add(newValue)
                    Exit Do
                Else
                    ' When catches reaches 1000 the matching candidate is added anyway; catches
                    ' then becomes 1001, which ends the Do loop.
                    If catches = 1000 Then
                        newValue = New BaseTenBlocksValueSet With {.NumericValue = candidate}
                        ValueSets.Add(newValue)
                        DuplicateCount += 1
                    End If
                End If
                catches = catches + 1
            Loop Until catches > 1000
        Next

        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    ''' <summary>
    ''' Question is the plain decimal text of the value and Answer is what ConvertToRoman returns
    ''' for it; the exercise's Edit repeats these same two steps.
    ''' </summary>
    Private Sub SetQuestionsAnswers()
        For Each element As BaseTenBlocksValueSet In ValueSets
            element.Question = CStr(element.NumericValue)
            element.Answer = Utilities.ConvertToRoman(element.NumericValue)
        Next
    End Sub
#End Region

#Region " Create Exercises "
    ''' <summary>
    ''' ExerciseIndex is the value set's position, which EditItem later uses to address the matching
    ''' answer bank entry.
    ''' </summary>
    Public Overrides Sub CreateExercises()
        Items.Clear()

        For cntr As Integer = 0 To ValueSets.Count - 1
            Dim exercise As New BaseTenBlocksExercise(ValueSets(cntr)) With {
                .ExerciseIndex = cntr
            }
            Items.Add(exercise)
        Next
    End Sub
#End Region

#Region " XML Options/Layout Read "
    ''' <summary>
    ''' Writes the options, then the base content, then an Exercises element holding each exercise's
    ''' XML, which is the layout ReadElement walks. Every item is cast to BaseTenBlocksExercise, so
    ''' Items must hold only those, as CreateExercises builds it.
    ''' </summary>
    Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        'exercises
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")

        For Each thisExercise As BaseTenBlocksExercise In Items
            writer = thisExercise.WriteXml(writer)
        Next

        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Restores the options, then rebuilds value sets from the first child (valueSet) of each
    ''' exercise element, adding them to whatever ValueSets already holds.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPath.XPathNodeIterator)
        If iterator Is Nothing Then Return

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        'Exercises
        Dim exerciseIterator As XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        exerciseIterator.MoveNext()
        exerciseIterator = exerciseIterator.Current.SelectChildren(XPath.XPathNodeType.Element)

        If exerciseIterator.Count > 0 Then
            Do While exerciseIterator.MoveNext
                Dim iterator2 As XPath.XPathNodeIterator = exerciseIterator.Current.SelectChildren(XPath.XPathNodeType.Element)
                iterator2.MoveNext()
                Dim valueSet As New BaseTenBlocksValueSet
                Dim iterator3 As XPath.XPathNodeIterator
                iterator3 = iterator2.Current.SelectChildren(XPath.XPathNodeType.Element)
                ' Attributes are read by position, not by name, so they must stay in the order
                ' WriteXml writes them: numericValue, question, answer. numericValue is parsed
                ' with the invariant culture to match how it was written.
                iterator3.Current.MoveToFirstAttribute()
                valueSet.NumericValue = Integer.Parse(iterator3.Current.Value, CultureInfo.InvariantCulture)
                iterator3.Current.MoveToNextAttribute()
                valueSet.Question = iterator3.Current.Value
                iterator3.Current.MoveToNextAttribute()
                valueSet.Answer = iterator3.Current.Value
                iterator3.Current.MoveToNextAttribute()
                ValueSets.Add(valueSet)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)
        End If
    End Sub
#End Region

#Region " Edit "
    ''' <summary>
    ''' Returns True only when the item is a BaseTenBlocksExercise whose editor was confirmed; the
    ''' answer bank entry at its ExerciseIndex is then replaced with the new answer.
    ''' </summary>
    Public Overrides Function EditItem(item As Item) As Boolean
        If item IsNot Nothing Then
            If item.ItemType = ItemTypeEnumeration.Exercise Then
                Dim exercise As BaseTenBlocksExercise = TryCast(item, BaseTenBlocksExercise)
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

#Region " Clone "
    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies the _valueSets reference, so it is replaced with ValueSets.Clone
        ' before the base class finishes the copy, keeping the two objects from sharing one
        ' collection.
        Dim new_BaseTenBlocks = DirectCast(MemberwiseClone(), BaseTenBlocks)
        new_BaseTenBlocks._valueSets = DirectCast(ValueSets.Clone, TCollection(Of BaseTenBlocksValueSet))

        'no collection variables to clone

        new_BaseTenBlocks = CType(MyBase.Clone(new_BaseTenBlocks), BaseTenBlocks)
        Return new_BaseTenBlocks
    End Function
#End Region

End Class
#End Region

#Region " Exercise "
''' <summary>
''' Lays out one value set as a row made of a question label, an equals label and an answer label,
''' with a line under the answer.
''' </summary>
Public Class BaseTenBlocksExercise : Inherits GeneralExercise

#Region " Fields and Properties "
    Private _valueSet As New BaseTenBlocksValueSet
    Friend Property ValueSet As BaseTenBlocksValueSet
        Get
            Return _valueSet
        End Get
        Set(value As BaseTenBlocksValueSet)
            _valueSet = value
        End Set
    End Property
#End Region

#Region " Constructor "
    Public Sub New(valueSet As BaseTenBlocksValueSet)
        Me.ValueSet = valueSet
    End Sub
#End Region

#Region " Calculate Solutions "
    Public Overrides Sub CalculateSolution()
        'calculated during value generation for Roman numerals
    End Sub
#End Region

#Region " Methods: Create Exercise Structure "
    ''' <summary>
    ''' Labels are added in display order; SetLocationLeft places them left to right in the order
    ''' the collection returns them, and the other methods look them up by these keys.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        Labels.Clear()
        Lines.Clear()

        Dim label As XLabel

        'question
        label = New XLabel With {.Alignment = StringAlignment.Far}
        Labels.Add(label, "question")

        'equals
        label = New XLabel With {.Alignment = StringAlignment.Far}
        Labels.Add(label, "equals")

        'answer
        label = New XLabel With {.Alignment = StringAlignment.Far}
        Labels.Add(label, "answer")

        'answer line
        Dim line = New XLine
        Lines.Add(line, "answerLine")
    End Sub

    ''' <summary>
    ''' Only the answer label takes keyColor, matching ApplyKeyColorChange. Each label's dimensions
    ''' are calculated after its font is set, since its size depends on the font.
    ''' </summary>
    Public Overrides Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        'labels
        For Each label As XLabel In Labels
            Select Case label.Key
                Case "question"
                    label.Text = ValueSet.Question
                    label.Font = font
                    label.CalculateDimensions()
                    label.Color = color
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                    label.Font = font
                    label.Color = color
                    label.CalculateDimensions()
                Case "answer"
                    label.Text = ValueSet.Answer
                    label.Font = font
                    label.Color = keyColor
                    label.CalculateDimensions()
            End Select
        Next

        'lines
        For Each line As XLine In Lines
            line.Color = color
        Next
    End Sub
#End Region

#Region " Methods: Calculate Dimensions, Locations "
    Public Overrides Sub CalculateDimensions()
        'Calculate the width/height of this Exercise
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    ''' <summary>
    ''' Each label adds its width plus 2 points of spacing, the same step SetLocationLeft uses.
    ''' Example: widths 20, 8 and 30 give an InnerWidth of 64, and OuterWidth adds the numbering
    ''' area to that.
    ''' </summary>
    Private Sub CalculateInnerWidthHorizontal()
        Dim cntr As Integer = 0
        Dim sum As Integer = 0

        'labels
        For cntr = 0 To Labels.Count - 1
            sum = sum + Labels(cntr).Width
            sum += 2 '1 pt spacing before and after each element
        Next

        InnerWidth = sum
        OuterWidth = sum + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Dim height As Integer = 0

        ' Row height comes from the answer label alone; all three labels get the same font in
        ' RefreshStructureFormat and the same top in SetLocationTop.
        height = Labels("answer").Height

        InnerHeight = height
    End Sub

    ''' <summary>
    ''' Places the labels after the numbering area, each starting 2 points past the previous label's
    ''' right edge. Example: left 100, numbering width 20 and a question 20 wide put the question at
    ''' 120 and the equals sign at 142. The answer line runs from the answer label's left edge to
    ''' the column's right edge at left + columnWidth.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)

        'set left location of the first label
        Dim labelLeft As Integer = left + ExerciseNumberingAreaWidth

        'set left location of every subsequent label
        For Each label As XLabel In Labels
            'allow 1 pt space before the element
            label.Left = labelLeft
            'allow 1 pt space after the element
            labelLeft = labelLeft + (label.Width + 2)
        Next

        'answer line
        'X1
        Lines("answerLine").X1 = Labels("answer").Left
        'X2
        Lines("answerLine").X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' The base call runs first, then every label takes Me.Top; the answer line is horizontal, with
    ''' both ends at the answer label's bottom.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)

        'set top location of all labels
        For Each label As XLabel In Labels
            label.Top = Me.Top
        Next

        'answer line
        'Y1
        Lines("answerLine").Y1 = Labels("answer").Top + Labels("answer").Height
        'Y2
        Lines("answerLine").Y2 = Labels("answer").Top + Labels("answer").Height
    End Sub
#End Region

#Region " Change Key Color "
    ''' <summary>
    ''' Recolors only the answer label, the one RefreshStructureFormat draws in the key color.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        Labels("answer").Color = keyColor
    End Sub
#End Region

#Region " Edit Exercise Data "
    ''' <summary>
    ''' Opens the editor with the current value; on OK with non-empty text, the value, question and
    ''' answer are all rewritten and True is returned. The editor will not close with OK until its
    ''' text parses as an Integer, which CInt then converts.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        'display a custom editor for revising this exercise
        Using editor As New BaseTenBlocksEditor()
        editor.GroupBox1.Text = ExerciseNumber.Text
        editor.TextBox1.Text = CStr(ValueSet.NumericValue)
        Dim exit_result As DialogResult = editor.ShowDialog()
        If exit_result = DialogResult.OK Then
            If editor.TextBox1.Text <> String.Empty Then
                ValueSet.NumericValue = CInt(editor.TextBox1.Text)
                ValueSet.Question = CStr(ValueSet.NumericValue)
                ValueSet.Answer = myMath.Utilities.ConvertToRoman(ValueSet.NumericValue)
                Return True
            End If
        End If
        End Using
        Return False
    End Function

    'used for answer banks
    Public Overrides Function AcquireFormattedSolution() As String
        Return ValueSet.Answer
    End Function
#End Region

#Region " Write XML "
    ''' <summary>
    ''' Writes an exercise element around one valueSet element whose three attributes ReadElement
    ''' reads back by position; a Nothing writer is returned unchanged.
    ''' </summary>
    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        'this method only writes the element for this exercise
        If writer IsNot Nothing Then

            writer.WriteStartElement("exercise")

            'valueSet
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("numericValue", ValueSet.NumericValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("question", ValueSet.Question)
            writer.WriteAttributeString("answer", ValueSet.Answer)
            writer.WriteEndElement()

            writer.WriteEndElement()
        End If

        Return writer
    End Function
#End Region

#Region " Clone "
    ''' <summary>
    ''' The copy gets its own cloned ValueSet rather than sharing the original's.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim new_BaseTenBlocks = DirectCast(MemberwiseClone(), BaseTenBlocksExercise)
        new_BaseTenBlocks.ValueSet = DirectCast(ValueSet.Clone, BaseTenBlocksValueSet)
        'no collection variables to clone
        new_BaseTenBlocks = DirectCast(MyBase.Clone(new_BaseTenBlocks), BaseTenBlocksExercise)
        Return new_BaseTenBlocks
    End Function
#End Region

End Class
#End Region
