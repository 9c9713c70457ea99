' Builds a geometry worksheet activity in which each exercise shows a drawn polygon and the answer
' key names it, optionally with side and vertex counts. Polygons keeps a catalogue of PolygonItem
' entries whose Active flags decide which shapes may be drawn. Generation copies random active
' names into PolygonsValueSet records, and each value set computes its answer text from the
' current Task. Each PolygonsExercise wraps one value set with a picture, an answer label and an
' answer line that it sizes, places and draws. Saved XML holds the catalogue and the value sets
' but no solution text, so solutions are rebuilt after loading.
Option Explicit On
Option Infer Off
Option Strict On
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Dialogs
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.Common
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.Drawing2D
Imports ZallaLor.MathResourceStudio6.Drawing2D.Free
Namespace Geometry
''' <summary>
''' Exercise set that drives generation, layout, shuffling, persistence and editing for the polygon
''' exercises; the Items collection holds one PolygonsExercise per entry of ValueSets, in the same
''' order.
''' </summary>
Public Class Polygons
    Inherits DocData.ExerciseSet
#Region " Member Variables "

    ''' <summary>
    ''' One record per exercise, in display order; the exercises built from it keep references to
    ''' these same objects.
    ''' </summary>
    Private _valueSets As New TCollection(Of PolygonsValueSet)
    Private _task As PolygonsTaskEnumeration = PolygonsTaskEnumeration.Identify
    Private _selectPolygonItems As String = String.Empty
    ''' <summary>
    ''' Catalogue of selectable shapes; its order is the order shown by the selector dialog and
    ''' written to XML, so EditElement1 can map checklist rows to entries by index.
    ''' </summary>
    Private _polygonItems As New TCollection(Of PolygonItem)
    ''' <summary>
    ''' Edge length of each drawn polygon in hundredths of an inch; the grid validator keeps it
    ''' within 50 to 500.
    ''' </summary>
    Private _polygonSize As Integer = 160

#End Region
#Region " Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of PolygonsValueSet)
        Get
            Return _valueSets
        End Get
    End Property
    ''' <summary>
    ''' The two display strings label the radio buttons for the enumeration's values, in order.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs(New String() {"Identify", "Identify, Sides, Vertices"})> _
    Public Property Task() As PolygonsTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As PolygonsTaskEnumeration)
            _task = value
        End Set
    End Property
    <TypeConverterAttribute(GetType(Properties.TypeConverters.ConverterGeneric))> _
    Public Property SelectPolygonItems() As String
        Get
            Return _selectPolygonItems
        End Get
        Set(ByVal value As String)
            value = String.Empty
            _selectPolygonItems = value
        End Set
    End Property
    Public ReadOnly Property PolygonItems() As TCollection(Of PolygonItem)
        Get
            Return _polygonItems
        End Get
    End Property
    ''' <summary>
    ''' The validator arguments are the inclusive minimum and maximum that the property grid
    ''' accepts.
    ''' </summary>
    <Browsable(True), PropertyValidatorAttribute(GetType(PropertyValidatorMinMax), New Object() {CType(50, Integer), CType(500, Integer)})> _
    Public Property PolygonSize() As Integer
        Get
            Return _polygonSize
        End Get
        Set(ByVal value As Integer)
            _polygonSize = value
        End Set
    End Property

#End Region
#Region " Inherited Methods "

    ''' <summary>
    ''' Adds this activity's three editors between the base class's initial and final property
    ''' groups, so GetInitialProperties must run first and GetFinalProperties last.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim iEnum As PropertyEnumerator = Nothing
        Dim pEnum As PropertyEnumerator = Nothing

        iEnum = GetInitialProperties(propGrid)
        ' Task is tagged ExerciseSetUpdate, matching the override that only recalculates
        ' solutions, so changing the task keeps the same polygons.
        pEnum = propGrid.AppendProperty(iEnum, 3, "Task", Me, "Task", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        pEnum.Property.Value.Look = New PropertyRadioButtonLook
        ' Sizes the row to fit one radio button per displayed value, which is two rows for the two
        ' task strings.
        pEnum.Property.HeightMultiplier = pEnum.Property.Value.GetDisplayedValues.Length
        pEnum.Property.Comment = "Sets the task for this activity."
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate

        ' The polygon selection is tagged ExerciseSetGenerate because changing the active set
        ' needs new random value sets; the edit button opens the dialog handled by EditElement1.
        pEnum = propGrid.AppendProperty(iEnum, 12, "Polygons", Me, "SelectPolygonItems", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        pEnum.Property.ImageIndex = 0
        pEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        pEnum.Property.Comment = "Selects the active polygons."

        ' Size only changes layout, so it is tagged Refresh, which reruns RefreshStructure without
        ' new data.
        pEnum = propGrid.AppendProperty(iEnum, 5, "Polygon Size", Me, "PolygonSize", "")
        pEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        pEnum.Property.Tag = PropertyTagEnumeration.Refresh
        pEnum.Property.Comment = "Sets the size of the polygon in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."

        GetFinalProperties(propGrid)
    End Sub
    ''' <summary>
    ''' ElementName is the XML element written by WriteElement, so changing it makes earlier saved
    ''' files unreadable as this activity.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        ElementName = "Geometry.Polygons"
        Name = "Polygons"
        Instructions.Text = "Identify the polygons."
        HasAnswerBank = True
    End Sub
    ''' <summary>
    ''' Order matters: solutions need value sets, exercises need value sets with solutions, and
    ''' structure needs exercises before the base class lays them out.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub
    ''' <summary>
    ''' Loaded value sets carry no solution text, so SetSolutions runs before the exercises are
    ''' built and RefreshStructure sets label text and sizes before the base class uses them.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal Width As Integer)
        SetSolutions()
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(Width)
    End Sub
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub
    ''' <summary>
    ''' Only the answer strings change; the exercises share these value set objects, so the new text
    ''' reaches their labels at the next RefreshStructure.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

#End Region
#Region " Load Operations "

    ''' <summary>
    ''' Rebuilds the default catalogue of 22 shapes; the entries that set Active to True are the 12
    ''' triangles, quadrilaterals, regular pentagon, hexagon and octagon, while the rest keep
    ''' PolygonItem's default Active value.
    ''' </summary>
    Private Sub LoadPolygonItems()
        PolygonItems.Clear()

        Dim polygonItem As PolygonItem = Nothing
        polygonItem = New PolygonItem
        polygonItem.Name = "Equilateral Triangle"
        polygonItem.Active = True
        polygonItem.Sides = 3
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Isosceles Triangle"
        polygonItem.Active = True
        polygonItem.Sides = 3
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Right Triangle"
        polygonItem.Active = True
        polygonItem.Sides = 3
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Scalene Triangle"
        polygonItem.Active = True
        polygonItem.Sides = 3
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Square"
        polygonItem.Active = True
        polygonItem.Sides = 4
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Rectangle"
        polygonItem.Active = True
        polygonItem.Sides = 4
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Trapezoid"
        polygonItem.Active = True
        polygonItem.Sides = 4
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Parallelogram"
        polygonItem.Active = True
        polygonItem.Sides = 4
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Rhombus"
        polygonItem.Active = True
        polygonItem.Sides = 4
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Irregular Quadrilateral"
        polygonItem.Sides = 4
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Regular Pentagon"
        polygonItem.Active = True
        polygonItem.Sides = 5
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Irregular Pentagon"
        polygonItem.Sides = 5
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Regular Hexagon"
        polygonItem.Active = True
        polygonItem.Sides = 6
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Irregular Hexagon"
        polygonItem.Sides = 6
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Regular Heptagon"
        polygonItem.Sides = 7
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Irregular Heptagon"
        polygonItem.Sides = 7
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Regular Octagon"
        polygonItem.Active = True
        polygonItem.Sides = 8
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Irregular Octagon"
        polygonItem.Sides = 8
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Regular Nonagon"
        polygonItem.Sides = 9
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Irregular Nonagon"
        polygonItem.Sides = 9
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Regular Decagon"
        polygonItem.Sides = 10
        PolygonItems.Add(polygonItem)

        polygonItem = New PolygonItem
        polygonItem.Name = "Irregular Decagon"
        polygonItem.Sides = 10
        PolygonItems.Add(polygonItem)
    End Sub

#End Region
#Region " Methods "

    ''' <summary>
    ''' Chooses NumberOfExercises random shapes from the active catalogue entries, trying to avoid
    ''' repeating a name within the set.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' A new or unloaded activity has an empty catalogue, so the defaults are loaded on first
        ' use; a catalogue read from a file is kept.
        If PolygonItems.Count = 0 Then LoadPolygonItems()

        ' Works on clones so that later edits to the catalogue do not change these picks.
        Dim selectedPolygons As New TCollection(Of PolygonItem)
        For Each pi As PolygonItem In PolygonItems
            If pi.Active = True Then
                Try
                    Dim polygonItem As PolygonItem = CType(pi.Clone, PolygonItem)
                    selectedPolygons.Add(polygonItem)
                Catch ex As InvalidCastException
                End Try
            End If
        Next
        ' With no active shapes the method returns before clearing, leaving the previous ValueSets
        ' and exercises in place.
        If selectedPolygons.Count = 0 Then Exit Sub

        Dim valueSet As PolygonsValueSet
        Dim counter As Integer
        Dim randomNumber As Integer

        ' Cleared only once there is something to pick from, and DuplicateCount restarts at zero
        ' for this run.
        ValueSets.Clear()
        DuplicateCount = 0

        For ndx As Integer = 0 To NumberOfExercises - 1
            counter = 0
            ' Up to 1001 random picks per exercise: the first non-duplicate is kept; if attempt
            ' number 1000 is still a duplicate, it is kept anyway and counted. For example, with
            ' 12 active shapes and 15 exercises, the first 12 are distinct and the last 3 are
            ' forced duplicates, giving DuplicateCount 3.
            Do
                valueSet = New PolygonsValueSet
                ' The upper bound of Random.Next is exclusive, so the index covers 0 to Count - 1.
                randomNumber = MyRandom.Next(0, selectedPolygons.Count)
                valueSet.Name = selectedPolygons.Item(randomNumber).Name
                valueSet.Sides = selectedPolygons.Item(randomNumber).Sides
                If IsDuplicate(valueSet) = False Then
                    ValueSets.Add(valueSet)
                    Exit Do
                Else
                    If counter = 1000 Then
                        ValueSets.Add(valueSet)
                        DuplicateCount += 1
                    End If
                End If
                counter += 1
            Loop While counter <= 1000
        Next
        ' Signals the base class to report repeated exercises when the active set was too small
        ' for the requested count.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub
    ''' <summary>
    ''' Linear scan over the value sets chosen so far; equality is by name only, so Right Triangle
    ''' and Scalene Triangle count as different even though both have 3 sides.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As PolygonsValueSet) As Boolean
        For ndx As Integer = 0 To ValueSets.Count - 1
            If ValueSets.Item(ndx).IsEqual(valueSet) = True Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Recomputes each answer string from the current Task; it needs no exercises and changes the
    ''' shared value set objects in place.
    ''' </summary>
    Private Sub SetSolutions()
        For Each valueSet As PolygonsValueSet In ValueSets
            valueSet.CalculateSolution(Task)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds Items from ValueSets, giving each exercise its zero-based position as
    ''' ExerciseIndex, which EditItem uses to find its answer bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        Dim counter As Integer

        For Each valueSet As PolygonsValueSet In ValueSets
            ' The value set is passed by reference, not cloned, so later SetSolutions calls change
            ' what this exercise shows.
            Dim exercise As New PolygonsExercise(valueSet)
            exercise.ExerciseIndex = counter
            Items.Add(exercise)
            counter += 1
        Next
    End Sub
    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub
    ''' <summary>
    ''' For each exercise, sets the polygon size and label text and fonts, then measures it, and
    ''' only after that aligns the answer lines, since SetAnswerLines reads the measured label
    ''' widths.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim exercise As PolygonsExercise
        For Each exercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, PolygonSize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            exercise.CalculateDimensions()
        Next
        SetAnswerLines()
    End Sub
    ''' <summary>
    ''' Two passes are needed because every answer line gets the widest label's width: for labels of
    ''' 80, 120 and 95, all three lines become 120 wide.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim exercise As Exercise
        Dim maxWidth As Integer
        For Each exercise In Items
            Dim labelWidth As Integer = exercise.AcquireAnswerLabelWidth
            If labelWidth > maxWidth Then maxWidth = labelWidth
        Next
        For Each exercise In Items
            exercise.AnswerLineWidth = maxWidth
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub
    ''' <summary>
    ''' Reorders the exercises by cloning the value sets in a scrambled index order and rebuilding
    ''' the exercises from them; the cloned value sets keep their solution text.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of PolygonsValueSet)
        Dim newItems As New ItemCollection
        Dim indexArray As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)

        ' The value set at new position ndx is the one at old position indexArray(ndx).
        For ndx As Integer = 0 To ValueSets.Count - 1
            newValueSets.Add(CType(ValueSets(indexArray(ndx)).Clone, PolygonsValueSet))
            newItems.Add(CType(Items(indexArray(ndx)).Clone, Exercise))
        Next

        ' Clearing Items before CreateExercises, which clears it again, leaves no old exercise in
        ' the collection while the new list is built.
        ValueSets.Clear()
        Items.Clear()

        For Each ValueSet As PolygonsValueSet In newValueSets
            ValueSets.Add(CType(ValueSet.Clone, PolygonsValueSet))
        Next
        ' The rebuilt exercises have no label text or measured size until a later
        ' RefreshStructure.
        CreateExercises()
        CreateStructure()
    End Sub

#End Region
#Region " Xml "

    ''' <summary>
    ''' Writes the activity element with the general properties, the base class content, the shape
    ''' catalogue and the value sets, in that order; ReadElement looks the two child groups up by
    ''' name.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)

        ' The whole catalogue is saved, Active flags included, so a reopened file keeps the user's
        ' shape selection.
        writer.WriteStartElement("Polygons", "http://www.zallalor.com")
        For Each polygonItem As PolygonItem In PolygonItems
            writer = polygonItem.WriteXml(writer)
        Next
        writer.WriteEndElement()

        ' Each value set is saved as its attributes only, without solution text, which is why
        ' SetupAfterOpen calls SetSolutions.
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As PolygonsValueSet In ValueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Saves the reusable settings without the generated value sets, so applying options to another
    ''' activity keeps its own exercises.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)

        writer.WriteStartElement("Polygons", "http://www.zallalor.com")
        For Each polygonItem As PolygonItem In PolygonItems
            writer = polygonItem.WriteXml(writer)
        Next
        writer.WriteEndElement()

        Return writer
    End Function
    ''' <summary>
    ''' Reads what WriteElement writes; catalogue entries and value sets are appended to the current
    ''' collections, not merged.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Dim iterator1 As XPathNodeIterator = Nothing
        Dim iterator2 As XPathNodeIterator = Nothing

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        ' Finds the first Polygons element below the current node; each child element becomes one
        ' catalogue entry read from its own child elements.
        iterator1 = iterator.Current.SelectDescendants("Polygons", "http://www.zallalor.com", True)
        iterator1.MoveNext()
        iterator2 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        If iterator2.Count > 0 Then
            While iterator2.MoveNext
                Dim polygonItem As New PolygonItem
                iterator1 = iterator2.Current.SelectChildren(XPathNodeType.Element)
                polygonItem.ReadXml(iterator1)
                PolygonItems.Add(polygonItem)
            End While
        End If

        ' Same pattern for the ValueSets group, with each child element turned into one
        ' PolygonsValueSet.
        iterator1 = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iterator1.MoveNext()
        iterator2 = iterator1.Current.SelectChildren(XPathNodeType.Element)
        If iterator2.Count > 0 Then
            While iterator2.MoveNext
                Dim valueSet As New PolygonsValueSet
                iterator1 = iterator2.Current.SelectChildren(XPathNodeType.Element)
                valueSet.ReadXml(iterator1)
                ValueSets.Add(valueSet)
            End While
        End If
    End Sub
    ''' <summary>
    ''' Reads only the general properties, base options and the catalogue, matching WriteOptions;
    ''' the Count check lets options without a Polygons group leave the catalogue untouched.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        Dim iterator1 As XPathNodeIterator = Nothing
        Dim iterator2 As XPathNodeIterator = Nothing

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)

        iterator1 = iterator.Current.SelectDescendants("Polygons", "http://www.zallalor.com", True)
        If iterator1.Count > 0 Then
            iterator1.MoveNext()
            iterator2 = iterator1.Current.SelectChildren(XPathNodeType.Element)
            If iterator2.Count > 0 Then
                While iterator2.MoveNext
                    Dim polygonItem As New PolygonItem
                    iterator1 = iterator2.Current.SelectChildren(XPathNodeType.Element)
                    polygonItem.ReadXml(iterator1)
                    PolygonItems.Add(polygonItem)
                End While
            End If
        End If
    End Sub

#End Region
#Region " Edit "

    ''' <summary>
    ''' Returns True only when an exercise editor reports a change, after which the answer bank
    ''' entry at that exercise's index is replaced by its new solution; PolygonsExercise.Edit shows
    ''' a message and returns False, so no answer bank entry is changed through it.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As PolygonsExercise = TryCast(item, PolygonsExercise)
            If exercise Is Nothing Then Return False
            If exercise.Edit = True Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution)
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Opens the shape selector on the catalogue and, on OK, copies each checklist row's state to
    ''' the catalogue entry with the same index, then regenerates the set.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean
        Dim dForm As New PolygonSelector(PolygonItems)
        Dim result As DialogResult = dForm.ShowDialog()

        If result = DialogResult.OK Then
            ' Rows in any state other than Checked or Unchecked leave that entry's Active flag as
            ' it was.
            For ndx As Integer = 0 To dForm.CheckListValues.Items.Count - 1
                If dForm.CheckListValues.GetItemCheckState(ndx) = CheckState.Checked Then
                    PolygonItems(ndx).Active = True
                ElseIf dForm.CheckListValues.GetItemCheckState(ndx) = CheckState.Unchecked Then
                    PolygonItems(ndx).Active = False
                End If
            Next
            ' New value sets are drawn from the updated active set; if none is active,
            ' GenerateNewData keeps the old exercises.
            ExerciseSetGenerate()
            Return True
        End If
        Return False
    End Function

#End Region
#Region " Clone "

    Public Overrides Function Clone() As Object
        ' PolygonItems is rebuilt from clones after MemberwiseClone, so the copy and the original
        ' each keep their own list. Toggling Active in one does not show in the other.
        Dim copy As Polygons = CType(MemberwiseClone(), Polygons)
        copy._valueSets = CType(ValueSets.Clone, TCollection(Of PolygonsValueSet))
        copy._polygonItems = New TCollection(Of PolygonItem)
        For Each pi As PolygonItem In PolygonItems
            copy._polygonItems.Add(CType(pi.Clone, PolygonItem))
        Next
        copy = CType(MyBase.Clone(copy), Polygons)
        Return copy
    End Function

#End Region
End Class
#Region " Exercise "

''' <summary>
''' A single exercise: one polygon picture with the answer label below it and an answer line under
''' the label, laid out to the right of the exercise number.
''' </summary>
Public Class PolygonsExercise
    Inherits Items.Exercise
#Region " Member Variables "

    ''' <summary>
    ''' The label shows the solution text and is drawn only on the answer key.
    ''' </summary>
    Private _labelAnswer As New XLabel
    Private _lineAnswer As New XLine
    Private _polygon As New Polygon
    ''' <summary>
    ''' Replaced by the constructor argument, so it refers to the set's shared value set rather than
    ''' a copy.
    ''' </summary>
    Private _valueSet As New PolygonsValueSet

#End Region
#Region " Properties "

    Public Overloads Property Polygon() As Polygon
        Get
            Return _polygon
        End Get
        Set(ByVal value As Polygon)
            _polygon = value
        End Set
    End Property
    Public Property ValueSet() As PolygonsValueSet
        Get
            Return _valueSet
        End Get
        Set(ByVal value As PolygonsValueSet)
            _valueSet = value
        End Set
    End Property

#End Region
#Region " Methods "

    Public Sub New()
        MyBase.new()
    End Sub
    ''' <summary>
    ''' Builds the polygon picture from the value set's name and side count; AcquireMetaImage runs
    ''' once here, so a later change of name or sides on the value set does not redraw the picture.
    ''' </summary>
    Public Sub New(ByVal valueSet As PolygonsValueSet)
        MyBase.new()
        _valueSet = valueSet
        _polygon.Name = valueSet.Name
        _polygon.Sides = valueSet.Sides
        _polygon.AcquireMetaImage()
    End Sub
    Public Overrides Sub CreateStructure()
        _labelAnswer.Alignment = StringAlignment.Near
    End Sub
    ''' <summary>
    ''' Must run before CalculateDimensions: it sets the square polygon size and the label text,
    ''' font and measured size that the layout uses.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal size As Integer)
        _polygon.Height = size
        _polygon.Width = size

        ' The text comes from the shared value set, so it reflects the last SetSolutions call.
        _labelAnswer.Text = _valueSet.Solution
        _labelAnswer.Font = font
        _labelAnswer.Color = keyColor
        _labelAnswer.CalculateDimensions()

        _lineAnswer.Color = color
    End Sub
    ''' <summary>
    ''' Width is the wider of polygon and label; height stacks polygon, a 2-unit gap, label and
    ''' answer line.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub
    Private Sub CalculateInnerWidthHorizontal()
        Dim width As Integer = 0
        If _polygon.Width > _labelAnswer.Width Then
            width = _polygon.Width
        Else
            width = _labelAnswer.Width
        End If
        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeightHorizontal()
        ' Uses the answer line's Width, which is its thickness; with size 160, a label 20 high and
        ' a line width of 1 the height is 183.
        InnerHeight = _polygon.Height + 2 + _labelAnswer.Height + _lineAnswer.Width
    End Sub
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return _labelAnswer.Width
    End Function
    ''' <summary>
    ''' Polygon, label and line all start just past the numbering area; the line runs to the right
    ''' edge of the column, so it spans the whole column width less the numbering area.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        _polygon.Left = left + ExerciseNumberingAreaWidth
        _labelAnswer.Left = left + ExerciseNumberingAreaWidth
        _lineAnswer.X1 = left + ExerciseNumberingAreaWidth
        _lineAnswer.X2 = left + columnWidth
    End Sub
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        _polygon.Top = top
        ' The 2-unit gap here must match the 2 added in CalculateInnerHeightHorizontal, or the
        ' label would leave the computed height.
        _labelAnswer.Top = top + _polygon.Height + 2
        ' The line is horizontal, so both ends sit at the label's bottom edge.
        _lineAnswer.Y1 = _labelAnswer.Top + _labelAnswer.Height
        _lineAnswer.Y2 = _labelAnswer.Top + _labelAnswer.Height
    End Sub
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        _labelAnswer.Color = keyColor
    End Sub
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function
    Public Overrides Function AcquireFormattedSolution() As String
        Return _valueSet.Solution
    End Function
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        _lineAnswer.Visible = answerLineOptions.MyAnswerLineVisibility
        _lineAnswer.Color = answerLineOptions.MyAnswerLineColor
        _lineAnswer.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        _lineAnswer.Width = answerLineOptions.MyAnswerLineWidth
    End Sub
    ''' <summary>
    ''' Every component moves by the same amount so the layout set by SetLocationLeft stays intact.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        _labelAnswer.Left += leftAdjustment
        _lineAnswer.X1 += leftAdjustment
        _lineAnswer.X2 += leftAdjustment
        _polygon.Left += leftAdjustment
    End Sub
    ''' <summary>
    ''' Same vertical shift for all components, keeping the gap and the line at the label's bottom.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        _labelAnswer.Top += topAdjustment
        _lineAnswer.Y1 += topAdjustment
        _lineAnswer.Y2 += topAdjustment
        _polygon.Top += topAdjustment
    End Sub
    ''' <summary>
    ''' Each drawn component and the value set are cloned so moving or editing the copy does not
    ''' change the original exercise.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim copy As PolygonsExercise = CType(MyBase.MemberwiseClone(), PolygonsExercise)
        copy._valueSet = CType(_valueSet.Clone, PolygonsValueSet)
        copy._polygon = CType(_polygon.Clone, Polygon)
        copy._labelAnswer = CType(_labelAnswer.Clone, XLabel)
        copy._lineAnswer = CType(_lineAnswer.Clone, XLine)
        copy.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return copy
    End Function
    ''' <summary>
    ''' The number and polygon are always drawn; the answer label only for the key, and the line
    ''' only when it is both visible and active.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, _
                    ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _polygon.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat)
        If drawKey = True Then _labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If _lineAnswer.Visible = True And _lineAnswer.Active = True Then _lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Only the polygon is released here; the flag stops a second call from disposing it again.
    ''' </summary>
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _polygon IsNot Nothing Then _polygon.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region

End Class
#End Region
#Region " ValueSet "

''' <summary>
''' Plain record of one exercise's shape and its answer text; WriteXml and ReadXml must keep the
''' same attribute order.
''' </summary>
Public Class PolygonsValueSet
    Implements ICloneable

#Region " Member Variables "

    Private _imageKey As String = String.Empty
    Private _name As String = String.Empty
    Private _sides As Integer
    ''' <summary>
    ''' Not saved to XML and left Nothing until CalculateSolution runs with a task it handles.
    ''' </summary>
    Private _solution As String
#End Region
#Region " Properties "

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property
    Public Property Sides() As Integer
        Get
            Return _sides
        End Get
        Set(ByVal value As Integer)
            _sides = value
        End Set
    End Property
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

#End Region
#Region " Methods "

    ''' <summary>
    ''' For Identify the answer is the name; for IdentifySidesVertices the vertex count equals the
    ''' side count, so a regular hexagon gives "Regular Hexagon S=6 V=6". Other task values leave
    ''' Solution unchanged.
    ''' </summary>
    Public Sub CalculateSolution(ByVal task As PolygonsTaskEnumeration)
        Select Case task
            Case PolygonsTaskEnumeration.Identify
                Solution = Name
            Case PolygonsTaskEnumeration.IdentifySidesVertices
                Solution = Name + " S=" + CStr(Sides) + " V=" + CStr(Sides)
        End Select
    End Sub
    ''' <summary>
    ''' Compares names only, which is the test GenerateNewData uses to avoid repeated shapes.
    ''' </summary>
    Public Function IsEqual(ByVal target As PolygonsValueSet) As Boolean
        If target Is Nothing Then Throw New ArgumentNullException("target")
        If target.Name = Name Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Writes a valueSet element with imageKey, name and sides as attributes; sides uses the
    ''' invariant culture so the file reads back the same under any locale.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Exit Function
        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("imageKey", _imageKey)
        writer.WriteAttributeString("name", _name)
        writer.WriteAttributeString("sides", _sides.ToString(System.Globalization.CultureInfo.InvariantCulture))
        writer.WriteEndElement()
        Return writer
    End Function
    ''' <summary>
    ''' Reads the attributes by position, not by name, in the order WriteXml writes them; reordering
    ''' either method swaps the values.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub

        iterator.Current.MoveToFirstAttribute()
        _imageKey = iterator.Current.Value
        iterator.Current.MoveToNextAttribute()
        _name = iterator.Current.Value
        iterator.Current.MoveToNextAttribute()
        _sides = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
    End Sub
    ''' <summary>
    ''' A shallow copy is enough because every field is a string or an integer.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As PolygonsValueSet = CType(MemberwiseClone(), PolygonsValueSet)
        Return copy
    End Function

#End Region

End Class

#End Region
End Namespace
