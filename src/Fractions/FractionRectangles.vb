' Holds the settings and data for a set of fraction-rectangle exercises and turns them into
' laid-out exercises. Generation draws random fractions, wraps each in a value set, applies the
' task and lowest-terms settings, and builds one exercise per value set. Update reruns only the
' last three steps, and Refresh only restyles and remeasures. Settings and value sets are written
' and read as XML, and after opening, exercises are rebuilt from the value sets that were read.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.Editors
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Fractions
Public Class FractionRectangles
    Inherits DocData.ExerciseSet

#Region " Private Variables "

    ''' <summary>
    ''' Fractions from the last generation, in exercise order; only GenerateNewData fills it and
    ''' only CreateValueSets reads it.
    ''' </summary>
    Private myFractions As New TCollection(Of Fraction)

#End Region

#Region " Properties "

    ''' <summary>
    ''' One value set per exercise, in the same order as Items, so ExerciseIndex i matches
    ''' ValueSets(i). Clone writes the backing field _ValueSets directly because the property is
    ''' read-only.
    ''' </summary>
    Public ReadOnly Property ValueSets() As New MyCollections.TCollection(Of FractionRectanglesValueSet)

    ''' <summary>
    ''' Shown as radio buttons; the two display strings stand for the enumeration's values in order.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Identify Fraction", "Shade Fraction")> _
    Public Property Task() As FractionRectanglesTaskEnumeration = FractionRectanglesTaskEnumeration.IdentifyFraction

    ''' <summary>
    ''' Pipe-separated denominator choices, handed as text to the random array builder in
    ''' GenerateNewData.
    ''' </summary>
    <Browsable(True)> _
    <TypeConverter(GetType(ConverterGeneric))> _
    <Editor(GetType(EditorDenominatorsReduced), GetType(UITypeEditor))> _
    Public Property Denominators() As String = "2|3|4|5|6|8"

    ''' <summary>
    ''' Copied to every value set before its solution is calculated.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValueDisplayedAs("", "")> _
    Public Property LowestTerms() As Boolean = True

    ''' <summary>
    ''' Passed to each exercise at format time; its grid row is tagged Refresh, so changing it
    ''' restyles the exercises without new fractions.
    ''' </summary>
    <Browsable(True)> _
    <ForceEditor()> _
    <Editor(GetType(EditorColor), GetType(UITypeEditor))> _
    Public Property ShadingColor() As Color = Color.Silver

#End Region

#Region " Get Properties "
    ''' <summary>
    ''' Appends four rows after the ones the base helper adds, then lets GetFinalProperties add the
    ''' rest. The Tag on each row names the step a change calls for: new fractions for Denominators,
    ''' an update for Task and Lowest Terms, and a refresh for Shading Color.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        ' Verify the parameters.
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")
        Dim initialProperty As PropertyEnumerator = Nothing
        Dim selectedProperty As PropertyEnumerator = Nothing
        initialProperty = GetInitialProperties(propGrid)

        selectedProperty = propGrid.AppendProperty(initialProperty, 3, "Task", Me, "Task", "")
        selectedProperty.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        selectedProperty.Property.Value.Look = New PropertyRadioButtonLook
        ' Gives one row per displayed option, so the two task choices give a height multiplier of
        ' 2.
        selectedProperty.Property.HeightMultiplier = selectedProperty.Property.Value.GetDisplayedValues().Length
        selectedProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        selectedProperty = propGrid.AppendProperty(initialProperty, 1, "Denominators", Me, "Denominators", "")
        selectedProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        selectedProperty.Property.Comment = "Sets the possible denominator values."

        selectedProperty = propGrid.AppendProperty(initialProperty, 2, "Lowest Terms", Me, "LowestTerms", "")
        selectedProperty.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        selectedProperty.Property.Value.Look = New PropertyCheckboxLook
        selectedProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        selectedProperty.Property.Comment = "Specifies whether fractions are in lowest terms."

        selectedProperty = propGrid.AppendProperty(initialProperty, 1, "Shading Color", Me, "ShadingColor", "")
        selectedProperty.Property.Tag = PropertyTagEnumeration.Refresh
        selectedProperty.Property.Comment = "The color used to shade the fractional parts. Press the ellipsis button to display the color selection dialog."

        GetFinalProperties(propGrid)
    End Sub
#End Region

#Region " Method: New "
    ''' <summary>
    ''' ElementName becomes the XML element name in WriteElement. HasAnswerBank marks the set as
    ''' keeping an answer bank, which EditItem updates after an edit.
    ''' </summary>
    Public Sub New()
        ' Update properties.
        ElementName = "Fractions.FractionRectangles"
        Name = "Fraction Identification - Rectangles"

        ' Update instructions.
        Instructions.Text = "Color the fraction."

        ' Options.
        HasAnswerBank = True
    End Sub
#End Region

#Region " Generate "
    ''' <summary>
    ''' Each step reads what the step before it built: fractions, then value sets, then their
    ''' settings and solutions, then exercises, then structure. The base call comes last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' Generate data.
        GenerateNewData()
        ' Create value sets.
        CreateValueSets()
        ' Update value sets.
        UpdateValueSets()
        ' Create exercises.
        CreateExercises()
        ' Create structure.
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub
#End Region

#Region " Update "
    ''' <summary>
    ''' Keeps the current value sets and fractions, reapplies Task and LowestTerms, and recalculates
    ''' solutions before rebuilding the exercises.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        ' Update value sets.
        UpdateValueSets()
        ' Create exercises.
        CreateExercises()
        ' Create structure.
        CreateStructure()

        MyBase.ExerciseSetUpdate()
    End Sub
#End Region

#Region " SetupAfterOpen "
    ''' <summary>
    ''' Value sets come from ReadElement, so no data is generated and no settings are reapplied;
    ''' exercises are rebuilt from the value sets that were read, then styled and measured.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Create exercises.
        CreateExercises()
        ' Create structure.
        CreateStructure()
        ' Refresh structure.
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub
#End Region

#Region " Method: Refresh "
    ''' <summary>
    ''' Runs the base refresh first, then restyles the exercises with the current appearance.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        ' Refresh structure.
        RefreshStructure()
    End Sub
#End Region

#Region " Generate New Data "
    ''' <summary>
    ''' Fills myFractions with one fraction per exercise. Denominators come from a 200-entry array
    ''' built from the Denominators text, indexed by GetRandomCounter200, and each candidate is
    ''' redrawn while it matches an earlier one.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim i As Integer = 0
        Dim d As Integer
        Dim n As Integer
        Dim f As Fraction
        Dim num As Integer()
        Dim duplicateExists As Boolean

        ' Generate fractions.
        ' Get array.
        num = MyMath.Utilities.GetRandomIntegerArray(Me.Denominators, 200)

        ' Clear collections.
        Me.myFractions.Clear()
        ' Reset here so the count covers this generation only.
        Me.DuplicateCount = 0

        For i = 0 To Me.NumberOfExercises - 1
            Dim iCount As Integer = 0

            ' Keep running until no duplicates.
            Do
                ' Get denominator.
                d = num(MyMath.Utilities.GetRandomCounter200())

                ' Get numerator.
                n = MyRandom.Next(1, d)

                ' Instantiate fraction.
                f = New Fraction(n, d, 0)

                ' Check for duplicates.
                For x As Integer = 0 To i - 1
                    ' Compares the candidate with every fraction chosen earlier in this run. A
                    ' match stops the scan with duplicateExists True; otherwise the last
                    ' comparison leaves it False. For the first exercise the scan is empty and the
                    ' flag keeps its starting False.
                    If f = Me.myFractions(x) Then
                        ' Break immediately.
                        duplicateExists = True
                        Exit For
                    Else
                        duplicateExists = False
                    End If
                Next

                ' No duplicates?
                If Not duplicateExists Then
                    ' Yes.
                    Me.myFractions.Add(f)
                    Exit Do
                Else
                    ' Check counter.
                    If iCount = 1000 Then
                        ' Yep.
                        Me.myFractions.Add(f)
                        ' When 1001 draws in a row for one exercise are all duplicates, the last
                        ' one is kept anyway and counted. iCount then becomes 1001, which ends the
                        ' loop, so every exercise gets exactly one fraction, as when the
                        ' denominators allow fewer distinct fractions than there are exercises.
                        Me.DuplicateCount += 1
                    End If
                    iCount = iCount + 1
                End If
            Loop Until iCount > 1000
        Next

        ' Set only when at least one forced duplicate was kept.
        If Me.DuplicateCount > 0 Then Me.ShowDuplicates = True
    End Sub
#End Region

#Region " Create ValueSets "
    ''' <summary>
    ''' Rebuilds ValueSets from myFractions, one per fraction in the same order; UpdateValueSets
    ''' fills in settings and solutions afterwards.
    ''' </summary>
    Private Sub CreateValueSets()
        Dim valueSet As FractionRectanglesValueSet

        ' Clear collection.
        Me.ValueSets.Clear()

        For Each f As Fraction In myFractions
            valueSet = New FractionRectanglesValueSet
            valueSet.Fraction = f
            Me.ValueSets.Add(valueSet)
        Next
    End Sub
#End Region

#Region " Update Value Sets "
    ''' <summary>
    ''' LowestTerms is assigned before CalculateSolution so the solution reflects the current
    ''' setting; Task is copied afterwards.
    ''' </summary>
    Private Sub UpdateValueSets()
        For Each valueSet As FractionRectanglesValueSet In ValueSets
            valueSet.LowestTerms = Me.LowestTerms
            valueSet.CalculateSolution()
            valueSet.Task = Me.Task
        Next
    End Sub
#End Region

#Region " Create Exercises "
    ''' <summary>
    ''' Replaces all items with one exercise per value set. ExerciseIndex is the item's position,
    ''' which EditItem uses to address the answer bank.
    ''' </summary>
    Public Sub CreateExercises()
        Dim exercise As FractionRectanglesExercise
        Dim i As Integer

        ' Clear collection.
        Me.Items.Clear()

        For i = 0 To Me.ValueSets.Count - 1
            ' Create exercise.
            exercise = New FractionRectanglesExercise(Me.ValueSets.Item(i))
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub
#End Region

#Region " Create Structure "
    ''' <summary>
    ''' CType throws InvalidCastException for any item that is not an Exercise.
    ''' </summary>
    Private Sub CreateStructure()
        Dim exercise As Exercise

        For Each item As Item In Me.Items
            exercise = CType(item, Exercise)
            exercise.CreateStructure()
        Next
    End Sub
#End Region

#Region " Refresh Structure "
    ''' <summary>
    ''' Styles, numbers, sets answer lines for and then measures every exercise, in that order, so
    ''' measuring sees the final fonts and answer lines.
    ''' </summary>
    Private Sub RefreshStructure()
        Dim exercise As FractionRectanglesExercise
        Dim font As Font
        Dim fontReduced As Font

        ' Format exercises.
        font = Me.Appearance.MyFont
        ' A 20-point font gives a 14-point reduced font.
        Dim s As Single = CType(font.Size * 0.7, Single) ' 70 % of font size.
        fontReduced = New Font(font.FontFamily, s, font.Style)

        For Each item As Item In Me.Items
            exercise = CType(item, FractionRectanglesExercise)
            exercise.RefreshStructureFormat(font, fontReduced, Appearance.MyColor, Appearance.MyKeyColor, Me.ShadingColor)

            ' Exercise numbering.
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next

        ' Set the answer lines.
        SetAnswerLines()

        ' Dimensions.
        For Each item As Item In Me.Items
            exercise = CType(item, FractionRectanglesExercise)
            exercise.CalculateDimensions()
        Next

        ' The reduced font is created by this method and disposed once formatting and measuring
        ' are done.
        fontReduced.Dispose()
    End Sub
#End Region

#Region " Set Answer Lines "
    ''' <summary>
    ''' Gives every exercise the same answer line width, the widest answer label in the set: label
    ''' widths 30, 45 and 38 give 45 for all. With no items the maximum stays 0.
    ''' </summary>
    Private Sub SetAnswerLines()
        Dim exercise As Exercise
        Dim width As Integer
        Dim iMaximum As Integer

        For Each item As Item In Me.Items
            exercise = CType(item, Exercise)
            Dim w As Integer = exercise.AcquireAnswerLabelWidth
            If w > iMaximum Then iMaximum = w
        Next

        ' Set width.
        width = iMaximum

        For Each item As Item In Me.Items
            exercise = CType(item, Exercise)
            exercise.AnswerLineWidth = width
            exercise.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next
    End Sub
#End Region

#Region " Shuffle "
    ''' <summary>
    ''' Reorders exercises by a scrambled index list: with three value sets and indexes 2, 0, 1, the
    ''' new order is third, first, second. Value sets are cloned in that order and the collections
    ''' are cleared. Exercises are then rebuilt from fresh clones, so ExerciseIndex is renumbered to
    ''' match the new positions.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim clonedValueSets As New TCollection(Of FractionRectanglesValueSet)
        Dim clonedItems As New ItemCollection
        Dim indexes As TCollection(Of Integer)

        indexes = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)

        For x As Integer = 0 To Me.ValueSets.Count - 1
            ' Clone value sets.
            clonedValueSets.Add(CType(Me.ValueSets(indexes(x)).Clone(), FractionRectanglesValueSet))
            clonedItems.Add(CType(Me.Items(indexes(x)).Clone, Exercise))
        Next

        ' Clear collections.
        Me.ValueSets.Clear()
        Me.Items.Clear()

        For Each valueSet As FractionRectanglesValueSet In clonedValueSets
            Me.ValueSets.Add(CType(valueSet.Clone, FractionRectanglesValueSet))
        Next
        Me.CreateExercises()
        Me.CreateStructure()
    End Sub
#End Region

#Region " WriteElement "
    ''' <summary>
    ''' Writes one element named ElementName that holds the general settings, the base class's
    ''' content, and a ValueSets element with each value set; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Verify parameters.
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

        ' Write element start.
        writer.WriteStartElement(Me.ElementName, "http://www.zallalor.com")

        ' Write properties.
        ' General Properties.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Base method.
        writer = MyBase.WriteElement(writer)

        ' Write value sets.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As FractionRectanglesValueSet In Me.ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        ' End value sets.
        writer.WriteEndElement()

        ' Write element end.
        writer.WriteEndElement()

        Return writer
    End Function
#End Region

#Region " WriteOptions "
    ''' <summary>
    ''' Writes only the settings, without value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        ' Verify parameters.
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

        ' Write options.
        ' General properties.
        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        ' Base method.
        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function
#End Region

#Region " ReadElement "
    ''' <summary>
    ''' A Nothing iterator leaves the set unchanged. After the settings and base content are read,
    ''' the first ValueSets descendant is located. Each of its child elements becomes one value set,
    ''' read from that element's own children and appended in document order.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        Dim valueSetsIterator As XPathNodeIterator
        Dim valueSet As FractionRectanglesValueSet
        Dim valueSetIterator As XPathNodeIterator

        If iterator Is Nothing Then Exit Sub

        ' General Properties.
        XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Base method.
        MyBase.ReadElement(iterator)

        valueSetsIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)

        ' Read value sets.
        valueSetsIterator.MoveNext()
        ' ValueSets element.
        valueSetsIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
        ' An empty ValueSets element adds nothing.
        If valueSetsIterator.Count > 0 Then
            ' Iterate through ValueSet elements.
            While valueSetsIterator.MoveNext
                ' ValueSet element.
                valueSet = New FractionRectanglesValueSet
                valueSetIterator = valueSetsIterator.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(valueSetIterator)
                Me.ValueSets.Add(valueSet)
            End While
        End If

    End Sub
#End Region

#Region " ReadOptions "
    ''' <summary>
    ''' Reads settings only; value sets are left as they are.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        ' General Properties.
        XmlUtilities.ReadProperties(iterator, Me, "General")

        ' Base method.
        MyBase.ReadOptions(iterator)
    End Sub
#End Region

#Region " EditItem "
    ''' <summary>
    ''' Handles only exercise items of the rectangles type; after an accepted edit, the answer bank
    ''' entry at the exercise's index takes the new solution. Returns False for Nothing, for other
    ''' items, or for a cancelled edit.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Item) As Boolean

        ' Exit if nothing passed.
        If item Is Nothing Then Return False

        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim ex As FractionRectanglesExercise = TryCast(item, FractionRectanglesExercise)
            If ex IsNot Nothing Then
                If ex.Edit Then
                    Me.AnswerBank.ChangeAnswerBank(ex.ExerciseIndex, ex.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function
#End Region

#Region " Clone Method "
    ''' <summary>
    ''' MemberwiseClone would share the value set collection, so the copy gets its own through
    ''' Clone; the base overload that takes the copy then finishes it.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim entity As FractionRectangles

        entity = CType(Me.MemberwiseClone(), FractionRectangles)

        ' Clone value sets.
        entity._ValueSets = CType(Me.ValueSets.Clone, TCollection(Of FractionRectanglesValueSet))

        ' Base method.
        entity = CType(Me.Clone(entity), FractionRectangles)

        Return entity
    End Function
#End Region

End Class
End Namespace
