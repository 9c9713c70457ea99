' Builds a worksheet of counting-pattern exercises, where each exercise asks the pupil to continue
' a number sequence from a start value by a fixed step. CountingPatterns draws random step/start
' pairs into ValueSets. It then pushes its settings into those sets in a fixed order: counts and
' hints, then direction and solution values, then the instruction text. Only after that does it
' wrap each set in a CountingPatternsExercise for layout and drawing. Each exercise keeps a
' reference to the same value-set object that the parent holds, so the parent and the exercise
' share that set's state. Only the value sets are written to XML; solution values are recomputed
' from them after a document is opened.
Imports ZallaLor.MathResourceStudio6.Enumerations.PropertyTagEnumeration
Imports ZallaLor.MathResourceStudio6.Enumerations.ItemTypeEnumeration
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MySystem
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Components
Imports System.Drawing.Drawing2D
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath

Namespace Numeration

    ''' <summary>
    ''' Exercise set whose public settings are edited in the property grid and whose per-exercise
    ''' data lives in ValueSets; the pipeline methods below must run in the order they are called,
    ''' because each step reads fields the previous one filled in.
    ''' </summary>
    Public Class CountingPatterns
        Inherits DocData.ExerciseSet

#Region "Members"

        ''' <summary>
        ''' Holds one value set per exercise, in exercise order; CreateExercises passes these same
        ''' instances to the exercises, so edits made through an exercise show up here and are what
        ''' WriteElement saves.
        ''' </summary>
        Private _valueSets As New TCollection(Of CountingPatternsValueSet)
        Public ReadOnly Property ValueSets() As TCollection(Of CountingPatternsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        ''' <summary>
        ''' Length of every generated sequence; SetHints copies it into each value set, and
        ''' CalculateSolution reads that copy, so a change only reaches the sets once SetHints runs.
        ''' </summary>
        Private _numberOfCounts As Int32 = 10
        <System.ComponentModel.Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 5, 20)>
        Public Property NumberOfCounts() As Int32
            Get
                Return _numberOfCounts
            End Get
            Set(value As Int32)
                _numberOfCounts = value
            End Set
        End Property

        ''' <summary>
        ''' Copied into every value set by SetSolutions; one setting applies to the whole worksheet,
        ''' not to individual exercises.
        ''' </summary>
        Private _direction As CountingPatternsDirectionEnumeration = CountingPatternsDirectionEnumeration.Ascend
        <System.ComponentModel.Browsable(True)>
        <PropertyValueDisplayedAs("Ascending", "Descending")>
        Public Property Direction() As CountingPatternsDirectionEnumeration
            Get
                Return _direction
            End Get
            Set(value As CountingPatternsDirectionEnumeration)
                _direction = value
            End Set
        End Property

        ''' <summary>
        ''' Upper end, inclusive, of the random step drawn per exercise; a negative step is allowed,
        ''' so an "ascending" sequence can still go down.
        ''' </summary>
        Private _countByHigh As Int32 = 9
        <System.ComponentModel.Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property CountByHigh() As Int32
            Get
                Return _countByHigh
            End Get
            Set(value As Int32)
                _countByHigh = value
            End Set
        End Property

        ''' <summary>
        ''' Lower end of the random step range; GenerateNewData passes it through
        ''' Utilities.CheckMinValue against CountByHigh before drawing.
        ''' </summary>
        Private _countByLow As Int32 = 1
        <System.ComponentModel.Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
        Public Property CountByLow() As Int32
            Get
                Return _countByLow
            End Get
            Set(value As Int32)
                _countByLow = value
            End Set
        End Property

        ''' <summary>
        ''' Lower end of the random start value range; it is checked against StartAtHigh the same
        ''' way as CountByLow.
        ''' </summary>
        Private _startAtLow As Int32 = 1
        <System.ComponentModel.Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
        Public Property StartAtLow() As Int32
            Get
                Return _startAtLow
            End Get
            Set(value As Int32)
                _startAtLow = value
            End Set
        End Property

        Private _startAtHigh As Int32 = 9
        <System.ComponentModel.Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), -9999, 9999)>
        Public Property StartAtHigh() As Int32
            Get
                Return _startAtHigh
            End Get
            Set(value As Int32)
                _startAtHigh = value
            End Set
        End Property

        ''' <summary>
        ''' Percentage of cells shown as given answers; each value set turns it into its own random
        ''' hint pattern in SetHints.
        ''' </summary>
        Private _hints As HintsEnumeration = HintsEnumeration.None
        <System.ComponentModel.Browsable(True)>
        <PropertyValueDisplayedAs("None", "10%", "20%", "25%", "33%", "50%", "100%")>
        Public Property Hints() As HintsEnumeration
            Get
                Return _hints
            End Get
            Set(value As HintsEnumeration)
                _hints = value
            End Set
        End Property

        ''' <summary>
        ''' Passed only to the table during RefreshStructure, so changing it needs a layout refresh
        ''' but no new data.
        ''' </summary>
        Private _cellSize As Int32 = 40
        <System.ComponentModel.Browsable(True)>
        <PropertyValidator(GetType(PropertyValidatorMinMax), 25, 100)>
        Public Property CellSize() As Int32
            Get
                Return _cellSize
            End Get
            Set(value As Int32)
                _cellSize = value
            End Set
        End Property

        Private _distribution As DistributionEnumeration = DistributionEnumeration.Balanced
        <System.ComponentModel.Browsable(True)>
        <PropertyValueDisplayedAs("Normal", "Balanced")>
        Public Property Distribution() As DistributionEnumeration
            Get
                Return _distribution
            End Get
            Set(value As DistributionEnumeration)
                _distribution = value
            End Set
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' The set has no answer bank and no answer lines, because the answers are written into the
        ''' table cells.
        ''' </summary>
        Public Sub New()

            ElementName = "Numeration.CountingPatterns"
            Name = "Counting Patterns"
            Instructions.Text = "Complete the counting tables."
            HasAnswerBank = False
            Appearance.HasAnswerLines = False

        End Sub

#End Region

#Region "Methods"

        Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)

            If propGrid Is Nothing Then Throw New ArgumentNullException(NameOf(propGrid))

            Dim _parentProp As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            Dim _CurrentProp As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            ' Set-specific rows are added between GetInitialProperties and GetFinalProperties, so
            ' they appear among the base class rows under the returned parent.
            _parentProp = MyBase.GetInitialProperties(propGrid)

            _CurrentProp = propGrid.AppendProperty(_parentProp, 5, "Number of Counts", Me, "NumberOfCounts", "")
            _CurrentProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            ' Counts, direction and hints carry ExerciseSetUpdate, and ExerciseSetUpdate below
            ' keeps the drawn value sets and only recomputes from them. The range properties carry
            ' ExerciseSetGenerate, which redraws the value sets.
            _CurrentProp.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            _CurrentProp.Property.Comment = "Sets the number of counts for the set. Range 5 to 20."

            _CurrentProp = propGrid.AppendProperty(_parentProp, 3, "Direction", Me, "Direction", "")
            _CurrentProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            _CurrentProp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            ' Row height is set to the number of displayed options so every radio button shows: 2
            ' rows for Direction, 7 for Hints.
            _CurrentProp.Property.HeightMultiplier = _CurrentProp.Property.Value.GetDisplayedValues().Length
            _CurrentProp.Property.Comment = "Sets whether the count will be ascending or descending."
            _CurrentProp.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

            _CurrentProp = propGrid.AppendProperty(_parentProp, 3, "Hints", Me, "Hints", "")
            _CurrentProp.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            _CurrentProp.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyRadioButtonLook
            _CurrentProp.Property.HeightMultiplier = _CurrentProp.Property.Value.GetDisplayedValues().Length
            _CurrentProp.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
            _CurrentProp.Property.Comment = "Sets the pecentage of solution hints."

            _CurrentProp = propGrid.AppendProperty(_parentProp, 5, "Cell Size", Me, "CellSize", "")
            _CurrentProp.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            _CurrentProp.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
            ' Cell size only affects drawing, so it carries the Refresh tag rather than an update
            ' or generate tag.
            _CurrentProp.Property.Tag = PropertyTagEnumeration.Refresh

            _CurrentProp = propGrid.AppendSubCategory(_parentProp, 1, "Count By")
            ' The range text is formatted with N0 in the current culture, so on en-US it reads
            ' "-999 to 999" and the start range reads "-9,999 to 9,999".
            Dim FromTo As String = (-999).ToString("N0", CultureInfo.CurrentCulture) + " to " + 999.ToString("N0", CultureInfo.CurrentCulture)
            Dim _subcatprop As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
            _subcatprop = propGrid.AppendProperty(_CurrentProp, 1, "Range High", Me, "CountByHigh", "")
            _subcatprop.Property.Comment = "Sets the high end of the count-by value range. Valid values: " + FromTo
            _subcatprop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            _subcatprop = propGrid.AppendProperty(_CurrentProp, 1, "Range Low", Me, "CountByLow", "")
            _subcatprop.Property.Comment = "Sets the low end of the count-by value range. Valid values: " + FromTo
            _subcatprop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            _CurrentProp = propGrid.AppendSubCategory(_parentProp, 1, "Start At")
            FromTo = (-9999).ToString("N0", CultureInfo.CurrentCulture) + " to " + 9999.ToString("N0", CultureInfo.CurrentCulture)
            _subcatprop = propGrid.AppendProperty(_CurrentProp, 1, "Range High", Me, "StartAtHigh", "")
            _subcatprop.Property.Comment = "Sets the high end of the start-at value range. Valid values: " + FromTo
            _subcatprop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            _subcatprop = propGrid.AppendProperty(_CurrentProp, 1, "Range Low", Me, "StartAtLow", "")
            _subcatprop.Property.Comment = "Sets the low end of the start-at value range. Valid values: " + FromTo
            _subcatprop.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

            MyBase.GetFinalProperties(propGrid)

        End Sub

        ''' <summary>
        ''' Full regeneration. New value sets come first. SetHints must precede SetSolutions because
        ''' it supplies NumberOfCounts. SetSolutions must precede SetPatternInstructions because the
        ''' text uses CountTo.
        ''' </summary>
        Public Overrides Sub ExerciseSetGenerate()

            GenerateNewData()
            SetHints()
            SetSolutions()
            SetPatternInstructions()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetGenerate()

        End Sub

        ''' <summary>
        ''' After loading, NumberOfCounts, hints and instructions come from the XML, so only the
        ''' solution values, which are not saved, are rebuilt before the structure and layout.
        ''' </summary>
        Public Overrides Sub SetupAfterOpen(width As Int32)

            SetSolutions()
            CreateExercises()

            CreateStructure()
            RefreshStructure()

            MyBase.SetupAfterOpen(width)

        End Sub

        Public Overrides Sub Refresh()

            ' The base refresh runs first, then each exercise is reformatted with the current
            ' fonts, colours and cell size and re-measured.
            MyBase.Refresh()
            RefreshStructure()

        End Sub

        ''' <summary>
        ''' Keeps the existing start and step of each set but rerolls hints, recomputes values and
        ''' overwrites the instruction text. Instructions typed in through Edit are therefore
        ''' replaced here.
        ''' </summary>
        Public Overrides Sub ExerciseSetUpdate()

            SetHints()
            SetSolutions()
            SetPatternInstructions()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.ExerciseSetUpdate()

        End Sub

        ''' <summary>
        ''' Draws NumberOfExercises step/start pairs, retrying on a repeat pair and counting forced
        ''' repeats in DuplicateCount.
        ''' </summary>
        Public Overrides Sub GenerateNewData()

            Dim _valueSet As CountingPatternsValueSet
            Dim _lowerRangeCountBy As Int32 = CountByLow
            Dim _higherRangeCountBy As Int32 = CountByHigh
            Dim _lowerRangeStartAt As Int32 = StartAtLow
            Dim _higherRangeStartAt As Int32 = StartAtHigh

            ' Only the low ends are adjusted; the high ends go into the draw unchanged.
            _lowerRangeCountBy = Utilities.CheckMinValue(_lowerRangeCountBy, _higherRangeCountBy)
            _lowerRangeStartAt = Utilities.CheckMinValue(_lowerRangeStartAt, _higherRangeStartAt)

            ' ValueSets is emptied here and DuplicateCount is reset, so every generation starts
            ' from nothing and earlier edits are discarded.
            ValueSets.Clear()
            DuplicateCount = 0

            For _ctr As Int32 = 0 To NumberOfExercises - 1
                Dim _loops As Int32 = 0
                Do
                    _valueSet = New CountingPatternsValueSet
                    ' The high end is passed as high + 1 so that, with an exclusive upper bound as
                    ' in Random.Next, the high value itself can be drawn. With the defaults 1 and
                    ' 9, steps range from 1 to 9.
                    _valueSet.CountBy = MyRandom.Next(_lowerRangeCountBy, _higherRangeCountBy + 1)
                    _valueSet.CountFrom = MyRandom.Next(_lowerRangeStartAt, _higherRangeStartAt + 1)
                    ' On a repeat, the draw is retried. If the repeat happens when _loops is 1000
                    ' (the 1001st attempt), it is kept anyway, and the increment to 1001 ends the
                    ' loop. Each exercise therefore always gets exactly one set.
                    If IsDuplicate(_valueSet) = True Then
                        If _loops = 1000 Then
                            ValueSets.Add(_valueSet)
                            DuplicateCount += 1
                        End If
                    Else
                        ' A fresh pair is added and the retry loop ends at once, skipping the
                        ' _loops increment.
                        ValueSets.Add(_valueSet)
                        Exit Do
                    End If
                    _loops += 1
                Loop While _loops <= 1000
            Next

            ' ShowDuplicates is only ever set to True here, never cleared, when at least one
            ' repeated pair had to be accepted.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If

        End Sub

        ''' <summary>
        ''' Linear scan of the sets drawn so far. A pair counts as a repeat only when both step and
        ''' start match; direction and count length are not compared. For example, step 2 from 5
        ''' differs from step 5 from 2.
        ''' </summary>
        Private Function IsDuplicate(valueSet As CountingPatternsValueSet) As Boolean

            For _index As Int32 = 0 To ValueSets.Count - 1
                If ValueSets.Item(_index).CountBy = valueSet.CountBy And ValueSets.Item(_index).CountFrom = valueSet.CountFrom Then Return True
            Next

            Return False

        End Function

        ''' <summary>
        ''' Builds each set's instruction text from its current step, start and CountTo, so
        ''' CalculateSolution must have run on the set first.
        ''' </summary>
        Private Sub SetPatternInstructions()

            Dim valueSet As CountingPatternsValueSet

            For Each valueSet In ValueSets
                valueSet.SetPatternInstructions()
            Next

        End Sub

        Private Sub SetHints()

            Dim valueSet As CountingPatternsValueSet

            ' NumberOfCounts is copied before hints are drawn because the hint pattern is sized
            ' from the set's own count.
            For Each valueSet In ValueSets
                valueSet.NumberOfCounts = NumberOfCounts
                valueSet.SetHints(Hints)
            Next

        End Sub

        Private Sub SetSolutions()

            Dim valueSet As CountingPatternsValueSet

            ' Stores the sheet-wide direction on each set before computing its values, since
            ' CalculateSolution branches on the set's own Direction.
            For Each valueSet In ValueSets
                valueSet.Direction = Direction
                valueSet.CalculateSolution()
            Next

        End Sub

        ''' <summary>
        ''' Replaces all items with new exercises that share the value-set instances. Each
        ''' exercise's ExerciseIndex equals its position in ValueSets, which EditItem passes to the
        ''' answer bank.
        ''' </summary>
        Public Sub CreateExercises()

            Me.Items.Clear()

            For _index As Int32 = 0 To ValueSets.Count - 1
                Dim _exercise As New CountingPatternsExercise(ValueSets(_index))
                _exercise.ExerciseIndex = _index
                Me.Items.Add(_exercise)
            Next

        End Sub

        Public Sub CreateStructure()

            ' Builds every exercise's table with one cell per count and applies its hint pattern;
            ' formatting and sizes come later in RefreshStructure.
            For Each _exercise As Exercise In Me.Items
                _exercise.CreateStructure()
            Next

        End Sub

        ''' <summary>
        ''' The first pass loads values, hints and formatting into every table and label. The second
        ''' pass computes sizes from the heights and widths those refreshed parts then report.
        ''' </summary>
        Public Sub RefreshStructure()

            For Each _exercise As CountingPatternsExercise In Me.Items
                _exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, CellSize)
                _exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            For Each _exercise As CountingPatternsExercise In Me.Items
                _exercise.CalculateDimensions()
            Next

        End Sub

        ''' <summary>
        ''' Reorders the exercises by a scrambled index list. Value sets are cloned into the new
        ''' order and the exercises are rebuilt from them, so indices and table contents follow the
        ''' new order.
        ''' </summary>
        Public Overrides Sub Shuffle()

            Dim _newsets As TCollection(Of CountingPatternsValueSet) = New TCollection(Of CountingPatternsValueSet)()
            Dim _newitems As ItemCollection = New ItemCollection()
            ' The scrambled list has one entry per value set and is used as a permutation: entry
            ' _ctr names which old set lands at position _ctr.
            Dim _intarray As TCollection(Of Int32) = Utilities.GetScrambledIntegers(ValueSets.Count)

            For _ctr As Int32 = 0 To ValueSets.Count - 1
                _newsets.Add(CType(ValueSets(_intarray(_ctr)).Clone(), CountingPatternsValueSet))
                _newitems.Add(CType(Items(_intarray(_ctr)).Clone(), Exercise))
            Next

            ValueSets.Clear()
            Items.Clear()

            For Each _vset As CountingPatternsValueSet In _newsets
                ' Each set is cloned a second time on re-adding, so the sets in ValueSets are not
                ' the ones held in _newsets.
                ValueSets.Add(CType(_vset.Clone(), CountingPatternsValueSet))
            Next
            CreateExercises()
            CreateStructure()

        End Sub

        ''' <summary>
        ''' Writes the general properties, then the base element data, then a ValueSets element with
        ''' one child per set. ReadElement reads them back in the same order.
        ''' </summary>
        Public Overrides Function WriteElement(writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteElement(writer)
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            For Each valueSet As CountingPatternsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement() 'ValueSets
            writer.WriteEndElement() 'element

            Return writer

        End Function

        ''' <summary>
        ''' Saves only the option properties and base options, without any value sets, so these
        ''' options can be applied to another set.
        ''' </summary>
        Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter

            If writer Is Nothing Then Throw New ArgumentNullException(NameOf(writer))
            writer = XmlUtilities.WriteProperties(writer, Me, "General")
            writer = MyBase.WriteOptions(writer)

            Return writer

        End Function

        ''' <summary>
        ''' Reads the properties and base data, then rebuilds each value set from the children of
        ''' the first ValueSets element found. The sets are appended to ValueSets as it stands, so
        ''' the loading object normally starts empty.
        ''' </summary>
        Public Overrides Sub ReadElement(iterator As XPathNodeIterator)

            If iterator Is Nothing Then Return
            Dim _iterator As XPathNodeIterator
            Dim _valueSetNodes As XPathNodeIterator
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadElement(iterator)
            ' The ValueSets element is located, then the iterator is switched to its element
            ' children, one per saved value set.
            _iterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
            _iterator.MoveNext()
            _iterator = _iterator.Current.SelectChildren(XPathNodeType.Element)
            If _iterator.Count > 0 Then
                While _iterator.MoveNext
                    ' The iterator over the set's child elements is handed to ReadXml, which moves
                    ' within that set's attributes and its hints child.
                    _valueSetNodes = _iterator.Current.SelectChildren(XPathNodeType.Element)
                    Dim valueSet As New CountingPatternsValueSet
                    valueSet.ReadXml(_valueSetNodes)
                    ValueSets.Add(valueSet)
                End While
            End If

        End Sub

        Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)

            If iterator Is Nothing Then Return
            XmlUtilities.ReadProperties(iterator, Me, "General")
            MyBase.ReadOptions(iterator)

        End Sub

        ''' <summary>
        ''' Only accepted items that are CountingPatternsExercise instances are edited. After a
        ''' confirmed edit, the answer-bank entry at the exercise's index gets the new formatted
        ''' solution, and True tells the caller something changed.
        ''' </summary>
        Public Overrides Function EditItem(item As Item) As Boolean

            If item IsNot Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim _exercise As CountingPatternsExercise = TryCast(item, CountingPatternsExercise)
                    If _exercise IsNot Nothing Then
                        If _exercise.Edit() = True Then
                            AnswerBank.ChangeAnswerBank(_exercise.ExerciseIndex, _exercise.AcquireFormattedSolution)
                            Return True
                        End If
                    End If
                End If
            End If

            Return False

        End Function

        ''' <summary>
        ''' The copy gets its own ValueSets collection, so clearing or reordering the copy's list
        ''' does not touch this one. The result is then passed through the base class Clone and cast
        ''' back.
        ''' </summary>
        Public Overrides Function Clone() As Object

            Dim _newitem As New CountingPatterns

            'Assign the memberwise clone
            _newitem = CType(MemberwiseClone(), CountingPatterns)
            'Deep copy the value sets
            _newitem._valueSets = CType(ValueSets.Clone(), TCollection(Of CountingPatternsValueSet))
            _newitem = CType(MyBase.Clone(_newitem), CountingPatterns)

            Return _newitem

        End Function

#End Region

    End Class

    ''' <summary>
    ''' One drawn exercise: an instruction label placed above a counting table. Both are built from
    ''' a value set that is shared with the parent's ValueSets.
    ''' </summary>
    Public Class CountingPatternsExercise
        Inherits Exercise

#Region "Members"

        Private m_table As New CountingPatternsTable
        Private m_label As New XLabel
        ''' <summary>
        ''' This initial instance is replaced by the constructor argument, so the exercise always
        ''' works on the caller's set.
        ''' </summary>
        Private m_valueSet As New CountingPatternsValueSet

#End Region

#Region "Constructor"

        Public Sub New(valueSet As CountingPatternsValueSet)
            m_valueSet = valueSet
        End Sub

#End Region

#Region "Methods"

        Public Overrides Sub CreateStructure()

            ' The table gets NumberOfCounts cells from the shared set. The set's counts must
            ' already be filled in by SetHints when this runs.
            m_table.Build(m_valueSet.NumberOfCounts, 1)
            m_table.ApplyHints(m_valueSet.Hints)
            m_label.Alignment = StringAlignment.Near

        End Sub

        ''' <summary>
        ''' Pushes the set's computed values and hint pattern into the table, then sets the label
        ''' text, font and colour and measures the label, so CalculateDimensions sees current sizes.
        ''' </summary>
        Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, cellSize As Int32)

            m_table.ApplyValues(m_valueSet.Values)
            m_table.ApplyHints(m_valueSet.Hints)
            m_table.Refresh(font, color, keyColor, cellSize)
            m_label.Text = m_valueSet.Instructions
            m_label.Font = font
            m_label.Color = color
            m_label.CalculateDimensions()

        End Sub

        Public Overrides Sub CalculateDimensions()

            ' The label sits on top of the table with a 2-unit gap, so the height is the sum plus
            ' 2. The width follows the table alone, and the outer width adds the numbering area on
            ' the left.
            InnerHeight = m_table.Height + m_label.Height + 2
            InnerWidth = m_table.Width
            OuterWidth = m_table.Width + ExerciseNumberingAreaWidth

        End Sub

        Public Overrides Sub SetLocationLeft(left As Int32, columnWidth As Int32)

            MyBase.SetLocationLeft(left, columnWidth)
            ' Table and label both start to the right of the numbering area, keeping them aligned
            ' under each other.
            m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
            m_label.Left = left + ExerciseNumberingAreaWidth

        End Sub

        Public Overrides Sub SetLocationTop(top As Int32)

            MyBase.SetLocationTop(top)
            m_label.Top = top
            ' The table's top is set below the label height plus the same 2-unit gap used in
            ' CalculateDimensions; the label must be measured before this runs.
            m_table.SetLocationTop(top + m_label.Height + 2)

        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)

            m_table.RefreshKeyColor(keyColor)

        End Sub

        ''' <summary>
        ''' Opens the editor filled with the start, step and instruction text. On OK with a
        ''' non-empty start, the three values are written into the shared set and the values are
        ''' recomputed.
        ''' </summary>
        Public Overrides Function Edit() As Boolean

            Using _dialog As New CountingPatternsEditor
            _dialog.GroupBox1.Text = ExerciseNumber.Text
            _dialog.TextBox1.Text = CType(m_valueSet.CountFrom, String)
            _dialog.TextBox2.Text = CType(m_valueSet.CountBy, String)
            _dialog.TextBox3.Text = CType(m_valueSet.Instructions, String)

            Dim _editflag As Boolean
            Dim _response As DialogResult
            _response = _dialog.ShowDialog()

            If _response = DialogResult.OK Then
                ' An empty start box leaves the set unchanged and makes Edit return False. A
                ' non-numeric start or step makes the CType conversion throw.
                If _dialog.TextBox1.Text <> String.Empty Then
                    m_valueSet.CountFrom = CType(_dialog.TextBox1.Text.Trim(), Int32)
                    m_valueSet.CountBy = CType(_dialog.TextBox2.Text.Trim(), Int32)
                    m_valueSet.Instructions = _dialog.TextBox3.Text.Trim()
                    ' Values are recomputed from the new start and step, but the table is not
                    ' refreshed here, and the instruction text is kept as typed rather than
                    ' rebuilt.
                    m_valueSet.CalculateSolution()
                    _editflag = True
                End If
            End If

            Return _editflag
            End Using

        End Function

        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Int32)
            MyBase.AdjustLocationLeft(leftAdjustment)
            m_table.AdjustLocationLeft(leftAdjustment)
            m_label.Left += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Int32)
            MyBase.AdjustLocationTop(topAdjustment)
            m_table.AdjustLocationTop(topAdjustment)
            m_label.Top += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object

            ' The copy gets its own value set, table, label and number label, so it no longer
            ' shares state with the parent's ValueSets.
            Dim _newitem As CountingPatternsExercise = CType(MemberwiseClone(), CountingPatternsExercise)
            _newitem.m_valueSet = CType(m_valueSet.Clone(), CountingPatternsValueSet)
            _newitem.m_table = CType(m_table.Clone(), CountingPatternsTable)
            _newitem.m_label = CType(m_label.Clone(), XLabel)
            _newitem.ExerciseNumber = CType(ExerciseNumber.Clone(), XLabel)

            Return _newitem

        End Function

        ''' <summary>
        ''' The number, table and label are each drawn with the same offsets and zoom, and drawKey
        ''' decides whether answers are shown.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Int32, offsetTop As Int32, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)

            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        End Sub

        ''' <summary>
        ''' Exercises are persisted through their value sets in CountingPatterns.WriteElement, not
        ''' through this method.
        ''' </summary>
        Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Data for one exercise: step, start and count, plus derived values, end value, hints and
    ''' instruction text. Only step, start, count, instructions and hints are saved; Values, CountTo
    ''' and Direction are rebuilt by CalculateSolution.
    ''' </summary>
    Public Class CountingPatternsValueSet
        Implements ICloneable

#Region "Members"

        Private _numberOfCounts As Int32
        Public Property NumberOfCounts As Int32
            Get
                Return _numberOfCounts
            End Get
            Set(value As Int32)
                _numberOfCounts = value
            End Set
        End Property

        Private _countBy As Int32
        Public Property CountBy() As Int32
            Get
                Return _countBy
            End Get
            Set(value As Int32)
                _countBy = value
            End Set
        End Property

        Private _countFrom As Int32
        Public Property CountFrom() As Int32
            Get
                Return _countFrom
            End Get
            Set(value As Int32)
                _countFrom = value
            End Set
        End Property

        ''' <summary>
        ''' Last value of the sequence, set by CalculateSolution; it is 0 when NumberOfCounts is 0.
        ''' </summary>
        Private _countTo As Int32
        Public Property CountTo() As Int32
            Get
                Return _countTo
            End Get
            Set(value As Int32)
                _countTo = value
            End Set
        End Property

        ''' <summary>
        ''' Sequence values in cell order; cleared and refilled on every CalculateSolution.
        ''' </summary>
        Private _values As New TCollection(Of Int32)
        Friend Property Values() As TCollection(Of Int32)
            Get
                Return _values
            End Get
            Set(value As TCollection(Of Int32))
                _values = value
            End Set
        End Property

        Private _direction As CountingPatternsDirectionEnumeration
        Public Property Direction As CountingPatternsDirectionEnumeration
            Get
                Return _direction
            End Get
            Set(value As CountingPatternsDirectionEnumeration)
                _direction = value
            End Set
        End Property

        Private _hints As New Hints
        Public Property Hints() As Hints
            Get
                Return _hints
            End Get
            Set(value As Hints)
                _hints = value
            End Set
        End Property

        Private _instructions As String = String.Empty
        Public Property Instructions() As String
            Get
                Return _instructions
            End Get
            Set(value As String)
                _instructions = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Fills Values with NumberOfCounts terms starting at CountFrom. Ascend adds CountBy each
        ''' step: start 3, step 4, 5 counts gives 3, 7, 11, 15, 19. Descend subtracts: start 20,
        ''' step 3, 4 counts gives 20, 17, 14, 11.
        ''' </summary>
        Public Sub CalculateSolution()

            Dim _number As Int32
            Values.Clear()
            Select Case Direction
                Case CountingPatternsDirectionEnumeration.Ascend
                    For _ctr As Int32 = 0 To NumberOfCounts - 1
                        If _ctr = 0 Then
                            _number = CountFrom
                        Else
                            _number += CountBy
                        End If
                        Values.Add(_number)
                    Next
                Case CountingPatternsDirectionEnumeration.Descend
                    For _ctr As Int32 = 0 To NumberOfCounts - 1
                        If _ctr = 0 Then
                            _number = CountFrom
                        Else
                            _number -= CountBy
                        End If
                        Values.Add(_number)
                    Next
            End Select
            ' The last term computed becomes CountTo: 19 and 11 in the examples above. With no
            ' counts, _number keeps its default, so CountTo is 0.
            CountTo = _number

        End Sub

        Public Sub SetPatternInstructions()

            ' Produces text such as "Count by 4 from 3 to 19". Numbers are joined with &, so they
            ' appear without group separators.
            _instructions = "Count by " & CountBy & " from " & CountFrom & " to " & CountTo

        End Sub

        Public Sub SetHints(hints As HintsEnumeration)

            ' The hint pattern is sized from this set's NumberOfCounts, which must be assigned
            ' before this call.
            Me.Hints.GetRandomHints(NumberOfCounts, hints)

        End Sub

        ''' <summary>
        ''' Attributes are written in the fixed order countBy, startAt, numberOfCounts,
        ''' instructions, because ReadXml reads them by position. Hints follow as one child element
        ''' per hint.
        ''' </summary>
        Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter

            If writer IsNot Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("countBy", CountBy.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("startAt", CountFrom.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("numberOfCounts", NumberOfCounts.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("instructions", Instructions)
                writer.WriteStartElement("hints")
                For Each _hint As Hint In Me.Hints.Items
                    ' Each hint's Active flag is written as "True" or "False", which ReadXml
                    ' converts back with CType.
                    writer.WriteElementString("hint", CType(_hint.Active, String))
                Next
                writer.WriteEndElement() 'hints
                writer.WriteEndElement() 'valueSet
            End If

            Return writer

        End Function

        ''' <summary>
        ''' Reads the four attributes by position, not by name, so their order must match WriteXml.
        ''' It then moves to the hints child and rebuilds the hint list from its elements.
        ''' </summary>
        Public Sub ReadXml(iterator As XPathNodeIterator)

            If iterator IsNot Nothing Then
                Dim _iterator As XPathNodeIterator
                iterator.Current.MoveToFirstAttribute()
                Me.CountBy = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.CountFrom = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.NumberOfCounts = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.Instructions = iterator.Current.Value
                ' Returns from the last attribute to the element, then advances the iterator onto
                ' the first child element, the hints element.
                iterator.Current.MoveToParent()
                iterator.MoveNext()
                ' Existing hints are cleared so the loaded list replaces the default hint pattern.
                Me.Hints.Items.Clear()
                _iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
                If _iterator.Count > 0 Then
                    While _iterator.MoveNext
                        Dim _hint As New Hint
                        ' Each hint element's text is converted back to Boolean. Any text other
                        ' than a Boolean string makes the conversion throw.
                        _hint.Active = CType(_iterator.Current.Value, Boolean)
                        Me.Hints.Items.Add(_hint)
                    End While
                End If
            End If

        End Sub

        ''' <summary>
        ''' Values and Hints are cloned so the copy can be recalculated or re-hinted without
        ''' changing this set.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            Dim _newitem As CountingPatternsValueSet = CType(MemberwiseClone(), CountingPatternsValueSet)
            _newitem.Values = CType(Values.Clone(), TCollection(Of Int32))
            _newitem.Hints = CType(Hints.Clone(), Hints)

            Return _newitem

        End Function

#End Region

    End Class

End Namespace
