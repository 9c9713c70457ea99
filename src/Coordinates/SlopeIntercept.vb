' Generates worksheet exercises that ask the student to graph lines given in slope-intercept form,
' each backed by a value set holding a slope, an intercept and the axis range. GenerateNewData
' fills m_valueSets with random slope/intercept pairs. CreateExercises turns each value set into
' an exercise after computing its solution. CreateStructure builds each exercise's object
' structure, and RefreshStructure pushes the grid formatting into it before measuring. When a
' document is opened, ReadElement refills the value sets and SetupAfterOpen rebuilds the exercises
' from them, while the grid appearance settings are shown in the property grid and saved as the
' "General" property group.
Imports System.Xml.XPath
Imports System.Xml
Imports VisualHint.SmartPropertyGrid
Imports System.ComponentModel
Imports System.Drawing.Design
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Properties.Editors


Namespace Coordinates
Public Class SlopeIntercept
    Inherits ExerciseSet

#Region "ExerciseSet Properites"
    ''' <summary>
    ''' The value sets hold the data the exercises are built from; Items is rebuilt from them
    ''' position by position, so both must stay in the same order.
    ''' </summary>
    Private m_valueSets As New TCollection(Of SlopeInterceptValueSet)

#End Region

#Region "Exercise Properties"


    ''' <summary>
    ''' Maximum grid size in hundredths of an inch; the 200-800 limit comes from the validator
    ''' attribute used by the property grid, and the setter itself does not clamp.
    ''' </summary>
    Private _gridSize As Integer = 300
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 200, 800)> _
    Public Property GridSize() As Integer
        Get
            Return _gridSize
        End Get
        Set(ByVal Value As Integer)
            _gridSize = Value
        End Set
    End Property

    Private _editGridFont As String = String.Empty
    ''' <summary>
    ''' Text form of GridFont that the property grid edits. Text the font parser rejects is never
    ''' kept: the field falls back to text built from the current font, or to empty when there is
    ''' none.
    ''' </summary>
    Public Property EditGridFont() As String
        Get
            Return _editGridFont
        End Get
        Set(ByVal Value As String)
            ' Assigning the same text again does nothing, which also stops the GridFont setter and
            ' this setter from calling each other endlessly.
            If _editGridFont <> Value Then
                Dim value2 As Font = FontUtilities.GetFontFromPropertyString(Value)
                If value2 IsNot Nothing Then
                    _editGridFont = Value
                    ' A successful parse also replaces the font itself, so editing the text is
                    ' enough to change the grid font.
                    _gridFont = value2
                Else
                    If _gridFont IsNot Nothing Then
                        _editGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
                    Else
                        _editGridFont = String.Empty
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The font the grid labels and numbers are drawn with; it is kept in step with EditGridFont in
    ''' both directions.
    ''' </summary>
    Private _gridFont As Font
    <Browsable(True)> _
    Public Property GridFont() As Font
        Get
            Return _gridFont
        End Get
        Set(ByVal Value As Font)
            _gridFont = Value
            If _gridFont IsNot Nothing Then
                ' Builds text such as "Arial, 10, Bold" from the name, size and style and passes
                ' it through the EditGridFont setter, which parses it and stores the parsed font
                ' in _gridFont.
                EditGridFont = _gridFont.Name & ", " & _gridFont.Size & ", " & _gridFont.Style.ToString
            Else
                EditGridFont = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' Number of integer points on each half-axis; it sets both axis maximums and the range the
    ''' intercepts are drawn from, so changing it needs new data.
    ''' </summary>
    Private _quadrantPoints As Integer = 7
    <Browsable(True), _
    PropertyValidator(GetType(PropertyValidatorMinMax), 5, 10)> _
    Public Property QuadrantPoints() As Integer
        Get
            Return _quadrantPoints
        End Get
        Set(ByVal Value As Integer)
            _quadrantPoints = Value
        End Set
    End Property

    Private _showAxes As Boolean = True
    <Browsable(True), _
    PropertyValueDisplayedAs("", "")> _
    Public Property ShowAxes() As Boolean
        Get
            Return _showAxes
        End Get
        Set(ByVal Value As Boolean)
            _showAxes = Value
        End Set
    End Property

    Private _showAxesLabels As Boolean = True
    <Browsable(True), _
    PropertyValueDisplayedAs("", "")> _
    Public Property ShowAxesLabels() As Boolean
        Get
            Return _showAxesLabels
        End Get
        Set(ByVal Value As Boolean)
            _showAxesLabels = Value
        End Set
    End Property

    Private _gridFontColor As Color = Color.DimGray
    <Browsable(True), _
    Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    ForceEditor()> _
    Public Property GridFontColor() As Color
        Get
            Return _gridFontColor
        End Get
        Set(ByVal Value As Color)
            _gridFontColor = Value
        End Set
    End Property

    Private _gridLineColor As Color = Color.Silver
    <Browsable(True), _
    Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    ForceEditor()> _
    Public Property GridLineColor() As Color
        Get
            Return _gridLineColor
        End Get
        Set(ByVal Value As Color)
            _gridLineColor = Value
        End Set
    End Property

    Private _axesLineColor As Color = Color.DimGray
    <Browsable(True), _
    Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    ForceEditor()> _
    Public Property AxesLineColor() As Color
        Get
            Return _axesLineColor
        End Get
        Set(ByVal Value As Color)
            _axesLineColor = Value
        End Set
    End Property

#End Region

#Region "Property Methods"

    ''' <summary>
    ''' Adds a "Grid" subcategory between the base class's opening and closing properties. Each Tag
    ''' says what a change triggers: QuadrantPoints regenerates the exercise data, and every other
    ''' grid setting only refreshes the display.
    ''' </summary>
    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim e1 As PropertyEnumerator = Nothing
        Dim e2 As PropertyEnumerator = Nothing
        Dim p As PropertyEnumerator = Nothing

        e1 = GetInitialProperties(propGrid)

        e2 = propGrid.AppendSubCategory(e1, 1, "Grid")

        p = propGrid.AppendProperty(e2, 4, "Axis Points in Quadrant", Me, "QuadrantPoints", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Comment = "Sets the number of x and y axis points in each quadrant. Valid values: 5 - 10."
        p.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        p = propGrid.AppendProperty(e2, 5, "Maximum Grid Size", Me, "GridSize", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        p.Property.Comment = "Sets the maxium size of the grid in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). The width or height of the grid may be less than the maximum depending on the maximum values of the axes. Valid values: 200 - 800."
        p.Property.Tag = PropertyTagEnumeration.Refresh

        p = propGrid.AppendProperty(e2, 2, "Show Axes Numbering", Me, "ShowAxes", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook()
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Determines whether the axes numbering is shown on the grid."

        p = propGrid.AppendProperty(e2, 2, "Show Axes Labels", Me, "ShowAxesLabels", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        p.Property.Value.Look = New PropertyCheckboxLook()
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "Determines whether labels for the x/y axes are shown on the grid."

        ' Binds the text property EditGridFont rather than GridFont, so the grid edits a string
        ' and the setter converts it to a font.
        p = propGrid.AppendProperty(e2, 12, "Grid Labels Font", Me, "EditGridFont", "")
        p.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "The font used to display the point labels and coordinates on the grid. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

        p = propGrid.AppendProperty(e2, 1, "Grid Numbering Color", Me, "GridFontColor", "")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "The color used to display the grid font for axes numbering and labels. Press the ellipsis button to display the color selection dialog."

        p = propGrid.AppendProperty(e2, 1, "Grid Line Color", Me, "GridLineColor", "")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "The color used to display the grid lines. Press the ellipsis button to display the color selection dialog."

        p = propGrid.AppendProperty(e2, 1, "Axes Line Color", Me, "AxesLineColor", "")
        p.Property.Tag = PropertyTagEnumeration.Refresh
        p.Property.Comment = "The color used to display the axes lines. Press the ellipsis button to display the color selection dialog."

        GetFinalProperties(propGrid)
    End Sub


#End Region


#Region "New"

    ''' <summary>
    ''' The grid font is assigned through the GridFont property, so EditGridFont gets its matching
    ''' text from the start.
    ''' </summary>
    Public Sub New()
        ElementName = "Coordinates.SlopeIntercept"
        Name = "Slope-Intercept Form"
        Instructions.Text = "Draw the graph of each line."
        HasAnswerBank = False
        HasDuplicateWarning = False
        Appearance.HasAnswerLines = False
        NumberOfExercises = 4
        GridFont = FontUtilities.GetFontClone(My.Forms.FormWorkspace.AppSettings.MyDocumentFonts.FontGridLabels)
    End Sub

#End Region


#Region "Exercise Set Create and Sub Methods"

    ''' <summary>
    ''' The order matters: value sets must exist before exercises are made from them, and exercises
    ''' before their structures are built.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()

        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' ReadElement has already loaded the value sets, so opening only rebuilds the exercises and
    ''' structures and then applies the formatting before the base setup runs.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()

        MyBase.SetupAfterOpen(width)
    End Sub


    ''' <summary>
    ''' The base refresh runs first, and then each exercise receives the current grid and text
    ''' formatting.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Builds NumberOfExercises new value sets from scratch. For each one, up to 11 slope/intercept
    ''' pairs are drawn until one does not match an earlier exercise.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim valueSet As SlopeInterceptValueSet
        Dim xMin As Integer
        Dim yMin As Integer
        m_valueSets.Clear()
        ' Counts the exercises whose attempts all repeated an earlier pair.
        DuplicateCount = 0

        For i = 0 To NumberOfExercises - 1
            'linear graph solutions
            valueSet = New SlopeInterceptValueSet
            xMin = (QuadrantPoints * -1)
            yMin = (QuadrantPoints * -1)

            ' The same value set object is overwritten on each attempt. If all 11 attempts
            ' collide, the last repeated pair is kept anyway and counted as a duplicate.
            For j = 0 To 10
                valueSet.Slope = GetSlope()
                ' The upper bound is QuadrantPoints + 1 so that, with an exclusive upper bound as
                ' in System.Random, the intercept can reach the top of the axis; for
                ' QuadrantPoints = 7 it lies in -7 to 7.
                valueSet.Intercept = MyRandom.Next(yMin, QuadrantPoints + 1)
                If IsDuplicate(valueSet) = False Then
                    Exit For
                Else
                    If j = 10 Then
                        DuplicateCount += 1
                    End If
                End If
            Next

            ' Both axes always span the full QuadrantPoints range, whatever slope was chosen.
            valueSet.XAxisMaxValue = QuadrantPoints
            valueSet.YAxisMaxValue = QuadrantPoints
            m_valueSets.Add(valueSet)
        Next

    End Sub
    ''' <summary>
    ''' Picks uniformly from 26 slopes: the 25 values -3, -2.75, … 2.75, 3 (0 included, giving a
    ''' horizontal line) plus 10. Quarter steps are exact in binary floating point, so the equality
    ''' tests in IsDuplicate compare them exactly.
    ''' </summary>
    Private Function GetSlope() As Single
        Dim list As New ArrayList()
        Dim num As Single = -3

        For i = 0 To 24
            list.Add(num)
            num += 0.25
        Next
        list.Add(10)

        Return list(MyRandom.Next(list.Count))
    End Function


    ''' <summary>
    ''' Checks only the sets already accepted. A match needs both slope and intercept to be equal,
    ''' so parallel lines with different intercepts are allowed.
    ''' </summary>
    Private Function IsDuplicate(ByVal valueSet As SlopeInterceptValueSet) As Boolean
        For i = 0 To m_valueSets.Count - 1
            If m_valueSets(i).Slope = valueSet.Slope Then
                If m_valueSets(i).Intercept = valueSet.Intercept Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds Items from the value sets. ExerciseIndex records each exercise's position, and
    ''' EditItem later uses it to find that exercise's answer-bank entry.
    ''' </summary>
    Public Sub CreateExercises()
        'create exercise objects
        Dim siExercise As SlopeInterceptExercise
        Items.Clear()

        For i = 0 To m_valueSets.Count - 1
            m_valueSets(i).CalculateSolution()
            siExercise = New SlopeInterceptExercise(m_valueSets(i))
            siExercise.ExerciseIndex = i
            Items.Add(siExercise)
        Next
    End Sub
    Public Sub CreateStructure()
        'call the createstructure method in the features classes that build the object structure
        For Each e As SlopeInterceptExercise In Items
            e.CreateStructure()
        Next
    End Sub
    Public Sub RefreshStructure()
        'call the refresh methods in the feature classes that manage the display structure
        For Each e As SlopeInterceptExercise In Items
            e.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, _
                                     GridSize, ShowAxes, GridFont, GridLineColor, AxesLineColor, _
                                     GridFontColor, ShowAxesLabels)
            e.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        'calculate exercise dimensions (for text wrapping, and etc)
        'this method relies on formatting data and needs to be called after refreshing the structure
        For Each e As SlopeInterceptExercise In Items
            e.CalculateDimensions()
            ' Answer-line options are applied after the dimensions are calculated, in the same
            ' pass.
            e.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub
    ''' <summary>
    ''' Reorders value sets and exercises with one shared permutation, so each exercise stays paired
    ''' with its data. For example, with three items and the order 2, 0, 1, the new first item is
    ''' the old third. Copies are taken before both collections are cleared, so nothing is lost when
    ''' the originals are removed.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim scrambled As New TCollection(Of SlopeInterceptValueSet)
        Dim newItems As New ItemCollection
        Dim scrambledIntegers As TCollection(Of Integer) = MyMath.Utilities.GetScrambledIntegers(m_valueSets.Count)

        For i = 0 To m_valueSets.Count - 1
            scrambled.Add(CType(m_valueSets(scrambledIntegers(i)).Clone, SlopeInterceptValueSet))
            newItems.Add(CType(Me.Items(scrambledIntegers(i)).Clone, Exercise))
        Next

        m_valueSets.Clear()
        Me.Items.Clear()

        For Each vs As SlopeInterceptValueSet In scrambled
            m_valueSets.Add(CType(vs.Clone, SlopeInterceptValueSet))
        Next

        For Each ex As Exercise In newItems
            Me.Items.Add(CType(ex.Clone, Exercise))
        Next

    End Sub

#End Region


#Region "Formatting Methods"

    ''' <summary>
    ''' A grid-label font change goes through the GridFont property, so EditGridFont is updated too.
    ''' </summary>
    Public Overrides Sub ApplyFontChange(ByVal applyChangeTo As FontChangeEnumeration, ByVal newFont As Font)

        MyBase.ApplyFontChange(applyChangeTo, newFont)

        If applyChangeTo = FontChangeEnumeration.GridLabels Then
            GridFont = FontUtilities.GetFontClone(newFont)
        End If

    End Sub

    ''' <summary>
    ''' A grid-line color change is applied to both the grid lines and the axis lines.
    ''' </summary>
    Public Overrides Sub ApplyColorChange(ByVal applyChangeTo As ColorChangeEnumeration, ByVal newColor As Color)

        MyBase.ApplyColorChange(applyChangeTo, newColor)

        If applyChangeTo = ColorChangeEnumeration.GridLabels Then
            GridFontColor = newColor
        End If

        If applyChangeTo = ColorChangeEnumeration.GridLines Then
            GridLineColor = newColor
            AxesLineColor = newColor
        End If

    End Sub
#End Region


#Region "Read/Write Methods"


    ''' <summary>
    ''' Writes one element named by ElementName, holding the "General" properties, the base class
    ''' content and a ValueSets element with one entry per value set. ReadElement expects this same
    ''' layout and order.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")

        'Call properties writer before child classes.
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As SlopeInterceptValueSet In m_valueSets
            writer = valueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()
        writer.WriteEndElement()

        Return writer
    End Function

    ''' <summary>
    ''' Saves only the settings, with no value sets, so an options file carries formatting but no
    ''' exercise data.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    ''' <summary>
    ''' Reads the settings, then turns each child element of the first ValueSets descendant into a
    ''' new value set. These are appended to m_valueSets in file order; the collection is not
    ''' cleared first.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        'Call properties writer before child classes.
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)

        'read out data for any valuesets
        iterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(XPathNodeType.Element)

        Dim valueSet As SlopeInterceptValueSet
        ' When the ValueSets element has no children, no value sets are added.
        If iterator.Count > 0 Then
            While iterator.MoveNext()
                valueSet = New SlopeInterceptValueSet()
                valueSet.ReadXml(iterator.Current.SelectChildren(XPathNodeType.Element))
                m_valueSets.Add(valueSet)
            End While
        End If
    End Sub


    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region


#Region "Edit Item, Element and Properties"

    ''' <summary>
    ''' Only slope-intercept exercises can be edited. When the exercise's Edit returns True, its
    ''' formatted solution replaces the answer-bank entry at its ExerciseIndex. The result tells the
    ''' caller whether anything changed.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item Is Nothing Then Return False

        If item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim siExercise As SlopeInterceptExercise = TryCast(item, SlopeInterceptExercise)
            If siExercise IsNot Nothing Then
                If siExercise.Edit = True Then
                    AnswerBank.ChangeAnswerBank(siExercise.ExerciseIndex, siExercise.AcquireFormattedSolution())
                    Return True
                End If
            End If
        End If

        Return False


    End Function

    ''' <summary>
    ''' Opens the font dialog for the grid font with the color option hidden. A confirmed choice
    ''' goes through GridFont so the text form follows, and the Using block disposes the dialog on
    ''' either return.
    ''' </summary>
    Public Overrides Function EditElement1() As Boolean

        Using myDialog As FormFontDialog = New FormFontDialog()

        myDialog.HideColorOption = True

        myDialog.MyFont = GridFont

        If myDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            GridFont = myDialog.MyFont
            Return True
        Else
            Return False
        End If
        End Using
    End Function

#End Region


#Region "Clone Methods"

    ''' <summary>
    ''' MemberwiseClone copies the reference to the value set collection, so the copy gets its own
    ''' cloned collection; this stops edits to one copy from changing the other's data. The base
    ''' Clone handles the inherited state.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newObj As SlopeIntercept = CType(Me.MemberwiseClone, SlopeIntercept)
        newObj = CType(MyBase.Clone(newObj), SlopeIntercept)
        newObj.m_valueSets = CType(Me.m_valueSets.Clone, TCollection(Of SlopeInterceptValueSet))
        Return newObj
    End Function

#End Region

End Class
End Namespace
