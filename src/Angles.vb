' Generates, lays out and stores an angle exercise set. Each angle is an AnglesValueSet holding a
' base rotation and a sweep. The value-set collection is the source of data, and the Items
' exercise list is rebuilt from it by CreateExercises whenever the data is generated, loaded or
' reordered. Generation runs in the order data, solutions, exercises, structure. Opening a file
' skips generation and rebuilds exercises from the value sets read by ReadElement. The editable
' options are exposed to a property grid with tags named after the update, generate and refresh
' steps.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath

Public Class Angles
    Inherits DocData.ExerciseSet

    ''' <summary>
    ''' One value set per exercise, in exercise order; CreateExercises uses each position as the
    ''' exercise's ExerciseIndex.
    ''' </summary>
    Private _valueSets As New TCollection(Of AnglesValueSet)

    Public ReadOnly Property ValueSets() As TCollection(Of AnglesValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    ''' <summary>
    ''' Defaults to asking for both classification and measurement; SetSolutions copies this onto
    ''' every value set, so changing it needs no new angles.
    ''' </summary>
    Private _task As AnglesTaskEnumeration = AnglesTaskEnumeration.ClassifyAndMeasure
    <Browsable(True), _
    PropertyValueDisplayedAs("Classify", _
                             "Measure", _
                             "Classify and Measure")> _
    Public Property Task() As AnglesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As AnglesTaskEnumeration)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' Selects which sweep range GenerateNewData draws from.
    ''' </summary>
    Private _angleType As AnglesEnumeration = AnglesEnumeration.InsideAndOutside
    <Browsable(True), _
    PropertyValueDisplayedAs("Inside", _
                             "Outside", _
                             "Inside and Outside")> _
    Public Property AngleType() As AnglesEnumeration
        Get
            Return _angleType
        End Get
        Set(ByVal value As AnglesEnumeration)
            _angleType = value
        End Set
    End Property

    ''' <summary>
    ''' Step between generated sweeps; Degrees5 makes every sweep a multiple of 5.
    ''' </summary>
    Private _increments As AnglesIncrementEnumeration = AnglesIncrementEnumeration.Degrees5
    <Browsable(True), _
    PropertyValueDisplayedAs("1 Degree", _
                             "5 Degrees", _
                             "10 Degrees", _
                             "15 Degrees")> _
    Public Property Increments() As AnglesIncrementEnumeration
        Get
            Return _increments
        End Get
        Set(ByVal value As AnglesIncrementEnumeration)
            _increments = value
        End Set
    End Property

    ''' <summary>
    ''' Drawing space in hundredths of an inch, so the default 160 is 1.6 inches; the validator
    ''' keeps it within 50 to 500.
    ''' </summary>
    Private _angleSize As Integer = 160
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 50, 500)> _
    Public Property AngleSize() As Integer
        Get
            Return _angleSize
        End Get
        Set(ByVal value As Integer)
            _angleSize = value
        End Set
    End Property

    ''' <summary>
    ''' Adds the four option rows between the base class's initial and final properties. Task is
    ''' tagged for an update because it only affects solutions. Angle type and increments are tagged
    ''' for regeneration because they change which angles are drawn. Size is tagged for a refresh
    ''' because it only changes drawing.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As VisualHint.SmartPropertyGrid.PropertyGrid)
        If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

        Dim ct As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        ct = GetInitialProperties(propGrid)

        p = propGrid.AppendProperty(ct, 3, "Task", Me, "Task", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        ' One row height per radio option, so all choices show without scrolling.
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetUpdate
        p.Property.Comment = "Sets the specific task for this activity."

        p = propGrid.AppendProperty(ct, 3, "Angle Type", Me, "AngleType", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the angle type."

        p = propGrid.AppendProperty(ct, 3, "Increments", Me, "Increments", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        p.Property.Value.Look = New PropertyRadioButtonLook
        p.Property.HeightMultiplier = p.Property.Value.GetDisplayedValues.Length
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        p.Property.Comment = "Sets the increment parameters for the generated angle degrees."

        p = propGrid.AppendProperty(ct, 5, "Angle Size", Me, "AngleSize", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Sets the size of the space in which the angle is drawn in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 50 to 500."

        GetFinalProperties(propGrid)
    End Sub

    Public Sub New()
        ElementName = "Angles"
        Name = "Angles"
        Instructions.Text = "Classify and measure the angles."
        ' The answer bank is enabled, so EditItem must keep it in step with edited exercises.
        HasAnswerBank = True
    End Sub

    ''' <summary>
    ''' Solutions are set before exercises are built, so the exercises wrap value sets that already
    ''' hold their answers. Structure comes after the exercises exist because CreateStructure walks
    ''' Items.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        SetSolutions()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Rebuilds exercises and layout from value sets already loaded by ReadElement, without drawing
    ''' new random data.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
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
        SetSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Fills ValueSets with NumberOfExercises angles, retrying so that no two share both base and
    ''' sweep. Each exercise gets up to 1001 attempts, with InnerLoop running from 0 to 1000. If the
    ''' last attempt still repeats an earlier pair, that pair is kept anyway and counted in
    ''' DuplicateCount.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim vs As AnglesValueSet
        Dim bAngle As Integer
        Dim sAngle As Integer
        Dim InnerLoop As Integer
        Dim IsDupe As Boolean
        ValueSets.Clear()
        DuplicateCount = 0
        For i = 0 To NumberOfExercises - 1
            'generate unique data with a limit
            InnerLoop = 0
            Do
                ' Outside ranges start past a straight angle: 181 for single degrees, 37*5 = 185,
                ' 19*10 = 190 and 13*15 = 195, so every outside sweep exceeds 180.
                Select Case AngleType
                    Case AnglesEnumeration.Inside
                        Select Case Increments
                            Case AnglesIncrementEnumeration.Degrees1
                                sAngle = MyRandom.Next(1, 180)
                            Case AnglesIncrementEnumeration.Degrees5
                                sAngle = (MyRandom.Next(1, 36)) * 5
                            Case AnglesIncrementEnumeration.Degrees10
                                sAngle = (MyRandom.Next(1, 18)) * 10
                            Case AnglesIncrementEnumeration.Degrees15
                                sAngle = (MyRandom.Next(1, 12)) * 15
                            Case Else
                                sAngle = MyRandom.Next(1, 180)
                        End Select
                    Case AnglesEnumeration.Outside
                        Select Case Increments
                            Case AnglesIncrementEnumeration.Degrees1
                                sAngle = MyRandom.Next(181, 360)
                            Case AnglesIncrementEnumeration.Degrees5
                                sAngle = (MyRandom.Next(37, 72)) * 5
                            Case AnglesIncrementEnumeration.Degrees10
                                sAngle = (MyRandom.Next(19, 36)) * 10
                            Case AnglesIncrementEnumeration.Degrees15
                                sAngle = (MyRandom.Next(13, 24)) * 15
                            Case Else
                                sAngle = MyRandom.Next(181, 360)
                        End Select
                    Case AnglesEnumeration.InsideAndOutside
                        Select Case Increments
                            Case AnglesIncrementEnumeration.Degrees1
                                sAngle = MyRandom.Next(1, 360)
                            Case AnglesIncrementEnumeration.Degrees5
                                sAngle = (MyRandom.Next(1, 72)) * 5
                            Case AnglesIncrementEnumeration.Degrees10
                                sAngle = (MyRandom.Next(1, 36)) * 10
                            Case AnglesIncrementEnumeration.Degrees15
                                sAngle = (MyRandom.Next(1, 24)) * 15
                            Case Else
                                sAngle = MyRandom.Next(1, 360)
                        End Select
                End Select

                ' The base rotation is one of four quarter turns, so the same sweep can appear in
                ' four orientations before it counts as a repeat.
                Select Case MyRandom.Next(4)
                    Case 0
                        bAngle = 0
                    Case 1
                        bAngle = 90
                    Case 2
                        bAngle = 180
                    Case 3
                        bAngle = 270
                End Select

                ' Compares only against sets already added for earlier exercises. For the first
                ' exercise this loop does not run and IsDupe keeps its initial False.
                For j = 0 To i - 1
                    If bAngle = ValueSets(j).AngleBase And sAngle = ValueSets(j).AngleSweep Then
                        IsDupe = True
                        Exit For
                    Else
                        IsDupe = False
                    End If
                Next

                If IsDupe = False Then
                    vs = New AnglesValueSet
                    vs.AngleBase = bAngle
                    vs.AngleSweep = sAngle
                    ValueSets.Add(vs)
                    Exit Do
                Else
                    ' Last attempt: the repeat is accepted so generation always finishes, and the
                    ' increment below pushes InnerLoop to 1001 to end the Do loop.
                    If InnerLoop = 1000 Then
                        vs = New AnglesValueSet
                        vs.AngleBase = bAngle
                        vs.AngleSweep = sAngle
                        ValueSets.Add(vs)
                        DuplicateCount += 1
                    End If
                End If
                InnerLoop += 1
            Loop Until InnerLoop > 1000
        Next
        ' Only switched on here, never reset, so an earlier warning stays set even when later
        ' generations produce no repeats.
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Private Sub SetSolutions()
        Dim vs As AnglesValueSet
        For Each vs In ValueSets
            vs.Task = Task
            vs.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Discards all current items and makes one AnglesExercise per value set, so edits held only in
    ''' the old items are lost.
    ''' </summary>
    Overloads Sub CreateExercises()
        Items.Clear()
        For i = 0 To ValueSets.Count - 1
            Dim ex As AnglesExercise = New AnglesExercise(ValueSets(i))
            ex.ExerciseIndex = i
            Items.Add(ex)
        Next
    End Sub

    Public Sub CreateStructure()
        Dim ex As Exercise
        For Each ex In Items
            ex.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' Formats each exercise with the current appearance and AngleSize before measuring it. Answer
    ''' lines are set last because they depend on the measured label widths.
    ''' </summary>
    Public Sub RefreshStructure()
        Dim ex As AnglesExercise
        For Each ex In Items
            ex.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, AngleSize)
            ex.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
            ex.CalculateDimensions()
        Next
        SetAnswerLines()
    End Sub

    ''' <summary>
    ''' Two passes: the first finds the widest answer label, and the second gives every exercise
    ''' that width so answer lines align. With no items the width stays 0.
    ''' </summary>
    Public Sub SetAnswerLines()
        Dim ex As Exercise
        Dim maxLabelWidth As Integer
        Dim labelWidth As Integer
        For Each ex In Items
            labelWidth = ex.AcquireAnswerLabelWidth()
            If labelWidth > maxLabelWidth Then maxLabelWidth = labelWidth
        Next
        For Each ex In Items
            ex.AnswerLineWidth = maxLabelWidth
            ex.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

    ''' <summary>
    ''' Reorders the value sets by a scrambled index list, then rebuilds the exercises from the new
    ''' order. For example, with three sets and order 2, 0, 1, the old third set becomes exercise 0.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim newValueSets As New TCollection(Of AnglesValueSet)
        Dim exercises As New Items.ItemCollection
        Dim i As Integer
        Dim order As TCollection(Of Int32) = MyMath.Utilities.GetScrambledIntegers(ValueSets.Count)
        For i = 0 To ValueSets.Count - 1
            newValueSets.Add(CType(ValueSets(order(i)).Clone, AnglesValueSet))
            exercises.Add(CType(Items(order(i)).Clone, Exercise))
        Next
        ValueSets.Clear()
        Me.Items.Clear()
        For Each vs As AnglesValueSet In newValueSets
            ValueSets.Add(CType(vs.Clone, AnglesValueSet))
        Next
        ' Rebuilding renumbers ExerciseIndex to match the new positions.
        Me.CreateExercises()
        Me.CreateStructure()
    End Sub

    ''' <summary>
    ''' Writes a namespaced element containing the General properties, the base class content and
    ''' then a ValueSets child with one entry per set. ReadElement expects this same layout.
    ''' </summary>
    Public Overrides Function WriteElement(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        Dim vs As AnglesValueSet

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each vs In ValueSets
            writer = vs.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    Public Overrides Function WriteOptions(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New System.ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Loads the properties and base content, then adds one value set per child element of the
    ''' first ValueSets descendant. Each value set reads from that child's own element children.
    ''' Sets are appended, so ValueSets must be empty before the call to avoid doubling.
    ''' </summary>
    Public Overrides Sub ReadElement(iterator As XPathNodeIterator)
        Dim vs As AnglesValueSet
        Dim ch As XPathNodeIterator

        If iterator Is Nothing Then Exit Sub

        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        ch = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        ch.MoveNext()
        ch = ch.Current.SelectChildren(XPathNodeType.Element)
        If ch.Count > 0 Then
            Do While ch.MoveNext
                vs = New AnglesValueSet
                vs.ReadXml(ch.Current.SelectChildren(XPathNodeType.Element))
                ValueSets.Add(vs)
            Loop
        End If
    End Sub

    Public Overrides Sub ReadOptions(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub


    ''' <summary>
    ''' Returns True only when an AnglesExercise was actually changed in its editor. In that case
    ''' the answer bank entry at the same index gets the new formatted solution.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If item Is Nothing Then Return False
        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim e As AnglesExercise = TryCast(item, AnglesExercise)
            If e IsNot Nothing Then
                If e.Edit() Then
                    AnswerBank.ChangeAnswerBank(e.ExerciseIndex, e.AcquireFormattedSolution)
                    Return True
                End If
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' MemberwiseClone would leave the copy sharing this instance's value-set collection, so the
    ''' copy is given the collection's own Clone before the base class finishes copying.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim e As Angles = CType(MyBase.MemberwiseClone, Angles)
        e._valueSets = CType(ValueSets.Clone, TCollection(Of AnglesValueSet))
        Return CType(MyBase.Clone(e), Angles)
    End Function


End Class
