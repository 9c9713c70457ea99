' Turns the chosen denominators into a set of random fractions and builds one grid exercise per
' fraction, where the student either identifies or shades the fraction. Data moves in one
' direction: GenerateNewData fills myFractions, CreateValueSets wraps each fraction in a
' FractionGridsValueSet, UpdateValueSets stamps the current Task on each set, and CreateExercises
' and CreateStructure build the exercise items from those sets. RefreshStructure then applies
' fonts, colours and answer lines. Only ValueSets is saved to and read back from XML, so reopening
' a file rebuilds exercises from the stored sets without drawing new fractions.
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports VisualHint.SmartPropertyGrid
Imports System.Xml.XPath
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyCollections.Utilities
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports ZallaLor.MathResourceStudio6.Properties
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Bugs

Namespace Fractions
    ''' <summary>
    ''' Exercise set whose ValueSets collection is the state that persists, while Items is rebuilt
    ''' from it whenever the set is generated, updated, opened or shuffled.
    ''' </summary>
    Public Class FractionGrids
        Inherits ExerciseSet

        ''' <summary>
        ''' Working list filled by GenerateNewData. It is read only by CreateValueSets, so it is
        ''' empty after a file is opened until the next generate.
        ''' </summary>
        Dim myFractions As New TCollection(Of Fraction)
        ''' <summary>
        ''' One value set per exercise, in display order. Exercise i is built from item i, and the
        ''' answer bank is also keyed by that index.
        ''' </summary>
        Private _valueSets As New TCollection(Of FractionGridsValueSet)

        Public ReadOnly Property ValueSets As TCollection(Of FractionGridsValueSet)
            Get
                Return _valueSets
            End Get
        End Property

        '--------------------------------------------------------------------------------------------------------------------------------------
        Private _task As FractionGridsTaskEnumeration = FractionGridsTaskEnumeration.IdentifyFraction
        ''' <summary>
        ''' Decides whether the student names the fraction or shades it. It is copied onto every
        ''' value set by UpdateValueSets, so changing it needs no new fractions.
        ''' </summary>
        <Browsable(True)>
        <PropertyValueDisplayedAs("Identify Fraction", "Shade Fraction")>
        Public Property Task() As FractionGridsTaskEnumeration
            Get
                Return _task
            End Get
            Set(ByVal value As FractionGridsTaskEnumeration)
                _task = value
            End Set
        End Property

        '--------------------------------------------------------------------------------------------------------------------------------------
        Private _denominators As String = "100"
        ''' <summary>
        ''' Text from which GenerateNewData draws denominators. The default draws every fraction
        ''' over 100.
        ''' </summary>
        <Browsable(True)>
        <TypeConverter(GetType(ConverterGeneric)), Editor(GetType(EditorDenominatorsHundredths), GetType(UITypeEditor))>
        Public Property Denominators() As String
            Get
                Return _denominators
            End Get
            Set(ByVal value As String)
                _denominators = value
            End Set
        End Property


        '--------------------------------------------------------------------------------------------------------------------------------------
        Private _lowestTerms As Boolean = True
        ''' <summary>
        ''' When True, each generated fraction is reduced before the duplicate check, so the check
        ''' compares reduced forms.
        ''' </summary>
        <Browsable(True)>
        <PropertyValueDisplayedAs("", "")>
        Public Property LowestTerms() As Boolean
            Get
                Return _lowestTerms
            End Get
            Set(ByVal value As Boolean)
                _lowestTerms = value
            End Set
        End Property

        ' --------------------------------------------------------------------------------------------------------
        Private _shadingColor As Color = Color.Silver
        ''' <summary>
        ''' Used only when formatting the grids in RefreshStructure, so a change needs a refresh and
        ''' no regeneration.
        ''' </summary>
        <Browsable(True)>
        <Editor(GetType(EditorColor), GetType(UITypeEditor))>
        <ForceEditor()>
        Public Property ShadingColor() As Color
            Get
                Return _shadingColor
            End Get
            Set(ByVal value As Color)
                _shadingColor = value
            End Set
        End Property

        ' -----------------------------------------------------------------------------------------
        ' 1. GetProperties
        '--------------------------------------------------------------------------------------------------------------------------------------
        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            ' Builds the property grid rows for this set, in the order they appear.
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If

            Dim prevEnum As PropertyEnumerator = Nothing 'to hold PropertyEnumerator
            Dim currentEnum As PropertyEnumerator 'to hold PropertyEnumerator
            ' Base rows go in first and GetFinalProperties runs last, so these four rows sit
            ' between the shared rows.
            prevEnum = GetInitialProperties(propGrid) 'insert initial properties

            ' Task is shown as a radio button list. The feel is looked up by name, so it fails if
            ' "radiobutton" has not been registered with the grid.
            currentEnum = propGrid.AppendProperty(prevEnum, 3, "Task", Me, "Task", _
                                                          "")
            ' 1. Feel (Radio Buttons) - must already be registered
            currentEnum.Property.Feel = _
                propGrid.GetRegisteredFeel("radiobutton")
            ' 2. Look 
            ' Add a look to the property.
            ' The radiobutton property has a look 
            ' containing a radio button.
            currentEnum.Property.Value.Look = _
                New PropertyRadioButtonLook
            ' 3. Height multiplier
            ' Set the property's HeightMultiplier
            ' equal to the number of options
            currentEnum.Property.HeightMultiplier = _
              currentEnum.Property.Value.GetDisplayedValues.Length

            ' The tag marks Task for the update path, which reapplies the task to the existing
            ' value sets and keeps the same fractions.
            currentEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate


            currentEnum = propGrid.AppendProperty(prevEnum, 1, "Denominators", Me, "Denominators", _
                                                "")
            ' Changing the denominators marks the set for full generation, because a new fraction
            ' list has to be drawn.
            currentEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentEnum.Property.Comment = _
                "Sets the possible denominator values."

            ' Shown as a checkbox through the registered "checkbox" feel and a checkbox look.
            currentEnum = propGrid.AppendProperty(prevEnum, 2, "Lowest Terms", Me, "LowestTerms", _
                                                "")
            currentEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox") 'set feel to checkbox
            currentEnum.Property.Value.Look = New PropertyCheckboxLook() 'set look to checkbox
            ' Reduction changes which fractions exist, so this row also marks the set for
            ' generation.
            currentEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentEnum.Property.Comment = _
                "Specifies whether fractions are in lowest terms."

            currentEnum = propGrid.AppendProperty(prevEnum, 1, "Shading Color", Me, "ShadingColor", _
                                                 "")
            ' Colour only affects how the grids are drawn, so this row is tagged for a refresh.
            currentEnum.Property.Tag = PropertyTagEnumeration.Refresh
            currentEnum.Property.Comment = "The color used to shade the fractional parts. Press the ellipsis button to display the color selection dialog."

            GetFinalProperties(propGrid) 'insert final properties

        End Sub

        ' ------------------------------------------------------------------------------------
        ' New
        ' ------------------------------------------------------------------------------------
        Public Sub New()
            ' ElementName becomes the XML element name in WriteElement, so changing it breaks
            ' reading of files saved earlier.
            ElementName = "Fractions.FractionGrids"
            Name = "Fraction Identification - Grids"
            Instructions.Text = "Color the fraction."
            HasAnswerBank = True
        End Sub

        ' -----------------------------------------------------------------------------------------
        ' ExerciseSetGenerate (OVERRIDE)
        '--------------------------------------------------------------------------------------------------------------------------------------
        Public Overrides Sub ExerciseSetGenerate()

            ' The order matters: fractions must exist before value sets, and value sets need their
            ' task before exercises are built from them. Structure is built last, over the
            ' finished items.
            GenerateNewData()
            CreateValueSets() ' clears collection and recreates based on new data
            UpdateValueSets() ' take action on current
            CreateExercises()
            CreateStructure() 'create structure for all exercises
            MyBase.ExerciseSetGenerate() 'Base class update 

        End Sub

        ' ------------------------------------------------------------------------------------
        ' ExerciseSetUpdate (OVERRIDE)
        ' ------------------------------------------------------------------------------------
        Public Overrides Sub ExerciseSetUpdate()
            ' Keeps the existing value sets and fractions. It only reapplies Task and rebuilds the
            ' exercises, so the student sees the same fractions in a new task form.
            UpdateValueSets()
            CreateExercises()
            CreateStructure()
            MyBase.ExerciseSetUpdate()
        End Sub

        ' ------------------------------------------------------------------------------------
        ' SetupAfterOpen (OVERRIDE) - i.e. the user has clicked a file to open it
        ' ------------------------------------------------------------------------------------
        Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
            ' ValueSets were already filled by ReadElement, so generation is skipped and exercises
            ' are rebuilt from the stored sets. RefreshStructure then applies the saved
            ' formatting.
            UpdateValueSets()
            CreateExercises()
            CreateStructure()
            RefreshStructure()
            MyBase.SetupAfterOpen(width)
        End Sub

        ' ------------------------------------------------------------------------------------
        ' Refresh (OVERRIDE)
        ' ------------------------------------------------------------------------------------
        Public Overrides Sub Refresh()
            ' The base refresh runs first, and the grid formatting is then reapplied over the
            ' current items.
            MyBase.Refresh()
            RefreshStructure()
        End Sub

        ' -----------------------------------------------------------------------------------------
        ' GenerateNewData (OVERRIDE)
        '--------------------------------------------------------------------------------------------------------------------------------------
        Public Overrides Sub GenerateNewData()
            ' Denominators are drawn from this array at a random index from GetRandomCounter200.
            Dim denominatorValues As Integer() = MyMath.Utilities.GetRandomIntegerArray(Denominators, 200)

            Dim denominator As Integer
            Dim numerator As Integer
            Dim fraction As Fraction

            ' Clearing here and resetting DuplicateCount makes each generate start fresh.
            ' ShowDuplicates is only ever set, never cleared, in this method.
            myFractions.Clear()
            DuplicateCount = 0

            Dim duplicates As Boolean

            For i As Integer = 0 To NumberOfExercises - 1

                ' The loop makes up to 101 tries (j from 0 to 100) per exercise, and a unique
                ' fraction exits early. Without the cap, a small denominator pool could loop
                ' forever, since denominators 2 and 3 give only three distinct fractions below
                ' one.
                For j As Integer = 0 To 100 '100 tries to find a unique entry. Necessary because of potential infinite loop
                    denominator = denominatorValues(MyMath.Utilities.GetRandomCounter200)
                    ' The upper bound of Random.Next is exclusive, so the numerator runs from 1 to
                    ' denominator minus 1. For denominator 100 that is 1 to 99, which keeps each
                    ' fraction between zero and one.
                    numerator = MyRandom.Next(1, denominator)
                    fraction = New Fraction(numerator, denominator, 0)
                    ' Reduction happens before the comparison, so with LowestTerms on, 50/100
                    ' becomes 1/2 and is treated as a repeat of an earlier 1/2.
                    If LowestTerms Then
                        fraction.ToLowestTerms()
                    End If
                    ' Compares against every fraction accepted so far for this set. For the first
                    ' exercise the loop does not run and the fraction is accepted at once.
                    For k As Integer = 0 To i - 1
                        If fraction = myFractions.Item(k) Then
                            duplicates = True
                            Exit For
                        Else
                            duplicates = False
                        End If
                    Next

                    If duplicates = False Then
                        myFractions.Add(fraction)
                        Exit For
                    End If

                    'If it makes it to here we went 100 times and didn't find a unique fraction. So add anyway and exit for
                    If j = 100 Then
                        ' The last try is reached only when all 101 tries matched an earlier
                        ' fraction, so the repeat is kept and counted rather than leaving an
                        ' exercise out.
                        myFractions.Add(fraction)
                        DuplicateCount += 1
                    End If
                Next

            Next

            ' Any forced repeat sets ShowDuplicates, which lets the count be reported.
            If DuplicateCount > 0 Then
                ShowDuplicates = True
            End If

        End Sub

        ' -----------------------------------------------------------------------------------------
        ' CreateValueSets - based on ExerciseSetGenerate
        '--------------------------------------------------------------------------------------------------------------------------------------
        Private Sub CreateValueSets()

            ' Replaces every value set, so a generate throws away all earlier per-exercise data.
            ValueSets.Clear()

            For Each fraction As Fraction In myFractions
                Dim valueSet As New FractionGridsValueSet
                valueSet.Fraction = fraction
                ValueSets.Add(valueSet)
            Next

        End Sub

        ' -----------------------------------------------------------------------------------------
        ' UpdateValueSets - based on ExerciseSetUpdate
        '--------------------------------------------------------------------------------------------------------------------------------------
        Private Sub UpdateValueSets()

            ' Writes the set-level Task into every value set. Exercises read the task from their
            ' value set, not from this class.
            For Each valueSet As FractionGridsValueSet In ValueSets
                valueSet.Task = Task
            Next

        End Sub

        ' -----------------------------------------------------------------------------------------
        ' CreateExercises
        '--------------------------------------------------------------------------------------------------------------------------------------
        Sub CreateExercises()

            ' Items is rebuilt from scratch. ExerciseIndex records each exercise's position, and
            ' EditItem later uses it to update the matching answer bank entry.
            Items.Clear()

            For i = 0 To ValueSets.Count - 1
                Dim exercise As New FractionGridsExercise(ValueSets.Item(i))
                exercise.ExerciseIndex = i
                Items.Add(exercise)
            Next

        End Sub

        ' -----------------------------------------------------------------------------------------
        ' CreateStructure
        '--------------------------------------------------------------------------------------------------------------------------------------
        Private Sub CreateStructure()

            ' Builds each exercise's structure after the whole item list exists.
            For Each exercise As Exercise In Items
                exercise.CreateStructure()
            Next

        End Sub

        ' -----------------------------------------------------------------------------------------
        ' RefreshStructure
        '--------------------------------------------------------------------------------------------------------------------------------------
        Private Sub RefreshStructure()
            ' Derives a smaller font from the appearance font at 70% of its size. For example, a
            ' 12 pt font gives an 8.4 pt small font.
            Dim exFont As Font = Appearance.MyFont
            Dim exFontSize As Single = CSng(exFont.Size * 0.7) 'exercise font is 70% size of problem                
            Dim smallFont As New Font(exFont.FontFamily, exFontSize, exFont.Style) 'new smaller font family                

            'apply new format to structure
            For Each exercise As FractionGridsExercise In Me.Items
                ' Fonts and colours are applied first because the answer label widths measured
                ' next depend on them.
                exercise.RefreshStructureFormat(exFont, smallFont, Appearance.MyColor, Appearance.MyKeyColor,
                                                ShadingColor)
                exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            Next

            ' Runs after formatting and before sizing, so each exercise's dimensions include the
            ' shared answer line width.
            SetAnswerLines()

            For Each exercise As FractionGridsExercise In Me.Items
                ' Dimensions are computed last, once fonts, numbering and answer lines are all
                ' set.
                exercise.CalculateDimensions()
            Next

            ' The small font is created on every refresh, and this releases the copy made here.
            smallFont.Dispose()

        End Sub

        Private Sub SetAnswerLines()

            ' Every answer line gets the width of the widest answer label, so the lines stay
            ' aligned. With label widths 30, 45 and 40, all three lines become 45 wide.
            Dim lineWidth As Integer

            For Each ex As Exercise In Items
                Dim w As Integer = ex.AcquireAnswerLabelWidth 'fraction requires the fraction width, not the entire string width
                If w > lineWidth Then
                    lineWidth = w
                End If
            Next
            ' Each exercise also takes the current answer line options from Appearance.
            For Each ex As Exercise In Items
                ex.AnswerLineWidth = lineWidth
                ex.SetAnswerLineOptions(Appearance.AnswerLines)
            Next
        End Sub

        ' -----------------------------------------------------------------------------------------
        ' Shuffle (OVERRIDE): Random Order
        '--------------------------------------------------------------------------------------------------------------------------------------
        Public Overrides Sub Shuffle()
            ' Puts the value sets in random order and rebuilds the exercises from them, so the
            ' display order and the exercise indices follow the new order.
            Dim shuffledValueSets As New TCollection(Of FractionGridsValueSet)
            Dim shuffledItems As New ItemCollection 'work on as items

            ' Gets the indices in scrambled order. With three sets and indices 2, 0, 1, the new
            ' order is the old third, first and second.
            Dim randomIndices As TCollection(Of Integer) = GetScrambledIntegers(ValueSets.Count) 'acquire random order of indices

            For i As Integer = 0 To ValueSets.Count - 1
                ' Each value set is cloned into the new order.
                shuffledValueSets.Add(CType(ValueSets(randomIndices(i)).Clone, FractionGridsValueSet))
                shuffledItems.Add(CType(Items(randomIndices(i)).Clone, Exercise))
            Next

            ' Both collections are cleared and only the value sets are refilled. The items are
            ' then rebuilt from them by CreateExercises and CreateStructure.
            ValueSets.Clear()
            Items.Clear()

            For Each a As FractionGridsValueSet In shuffledValueSets
                ValueSets.Add(CType(a.Clone, FractionGridsValueSet))
            Next
            CreateExercises()
            CreateStructure()
        End Sub

        ' ------------------------------------------------------------------------------------
        ' WriteElement
        ' ------------------------------------------------------------------------------------
        Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            ' Writes the outer element, then the General properties, then the base data, then a
            ' ValueSets wrapper. ReadElement reads the saved data back in that order, so the two
            ' must change together.
            writer.WriteStartElement(ElementName, "http://www.zallalor.com")

            'write element-specific properties
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'write element-generic properties
            writer = MyBase.WriteElement(writer)

            'write properties specific to this class
            writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
            ' Each value set writes its own child element inside the ValueSets wrapper.
            For Each valueSet As FractionGridsValueSet In ValueSets
                writer = valueSet.WriteXml(writer)
            Next
            writer.WriteEndElement()

            ' Closes the outer element opened at the start. The ValueSets element was already
            ' closed just above.
            writer.WriteEndElement()
            Return writer
        End Function

        ' ------------------------------------------------------------------------------------
        ' WriteOptions
        ' ------------------------------------------------------------------------------------
        Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
            ' Options hold only settings (the General properties plus the base options), with no
            ' value sets, so they can be applied without the fraction data.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            'Write this-specific options
            writer = XmlUtilities.WriteProperties(writer, Me, "General")

            'Write exercise set generic options
            writer = MyBase.WriteOptions(writer)

            Return writer
        End Function

        ' ------------------------------------------------------------------------------------
        ' ReadElement
        ' ------------------------------------------------------------------------------------
        Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
            ' A null iterator is ignored, and the set keeps its current state.
            If Not iterator Is Nothing Then

                'read element-specific nodes
                XmlUtilities.ReadProperties(iterator, Me, "General")

                'read element-generic nodes
                MyBase.ReadElement(iterator)

                Dim [overrides] As XPathNodeIterator
                ' Finds the first ValueSets element under the current node and moves on to its
                ' child elements, one for each saved value set.
                [overrides] = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
                [overrides].MoveNext()
                [overrides] = [overrides].Current.SelectChildren(XPathNodeType.Element)
                ' Each child element becomes a new value set, and its own child elements are
                ' passed to ReadXml. New sets are appended to whatever ValueSets already holds.
                If [overrides].Count > 0 Then
                    Dim currentValueSet As FractionGridsValueSet
                    Dim valueSetIterator As XPathNodeIterator
                    While [overrides].MoveNext
                        currentValueSet = New FractionGridsValueSet
                        valueSetIterator = [overrides].Current.SelectChildren(XPathNodeType.Element)
                        currentValueSet.ReadXml(valueSetIterator)
                        ValueSets.Add(currentValueSet)
                    End While
                End If

            End If
        End Sub

        ' ------------------------------------------------------------------------------------
        ' ReadOptions
        ' ------------------------------------------------------------------------------------
        Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
            If Not iterator Is Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "General")
                MyBase.ReadOptions(iterator)
            End If
        End Sub

        ' ------------------------------------------------------------------------------------
        ' EditItem
        ' ------------------------------------------------------------------------------------
        Public Overrides Function EditItem(ByVal item As Item) As Boolean
            ' Returns True only when the item is a grid exercise and its editor reports a change.
            ' In that case the answer bank entry at the exercise's index is replaced with its new
            ' formatted solution.
            If Not item Is Nothing Then
                If item.ItemType = ItemTypeEnumeration.Exercise Then
                    Dim x As FractionGridsExercise = TryCast(item, FractionGridsExercise)
                    If Not x Is Nothing Then
                        If x.Edit Then
                            AnswerBank.ChangeAnswerBank(x.ExerciseIndex, x.AcquireFormattedSolution())
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        End Function

        '------------------------------------------------------------------------------------
        ' Clone 
        ' ------------------------------------------------------------------------------------
        Public Overrides Function Clone() As Object
            Dim obj As FractionGrids = CType(Me.MemberwiseClone, FractionGrids)
            'clone lists
            obj._valueSets = CType(ValueSets.Clone, TCollection(Of FractionGridsValueSet))
            ' ValueSets is replaced by the result of its Clone, so the copy does not hold the same
            ' collection object as the original. The base Clone then finishes the copy.
            obj = CType(MyBase.Clone(obj), FractionGrids)
            Return obj
        End Function
    End Class

End Namespace
