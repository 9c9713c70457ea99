' Builds tables of values, one per exercise, and marks a share of each table's cells as hints.
' Generation creates the exercises and their structure, then draws a fresh hints collection per
' exercise and applies it. An update recalculates solutions and draws new hints. Reopening applies
' the hints already held, such as those ReadExercises loads, without drawing new ones.
' MyHintsCollections is matched to Items by position, and saved data passes through WriteExercises
' and ReadExercises.
Imports VisualHint.SmartPropertyGrid

Public MustInherit Class TableActivity
    Inherits DocData.ExerciseSet


#Region "Member Variables"
    ''' <summary>
    ''' Filled by ReadExercises with one table per saved exercise; the Clone overload replaces it in
    ''' the copy.
    ''' </summary>
    Private _myValuesTables As New MyCollections.TCollection(Of MyMath.ValuesTable)
    Private _rows As Integer = 5
    Private _columns As Integer = 5
    Private _hints As Enumerations.HintsEnumeration = Enumerations.HintsEnumeration.None
    ''' <summary>
    ''' Measured in hundredths of an inch, as the grid comment states; in this class it reaches the
    ''' exercises only through RefreshStructure.
    ''' </summary>
    Private _cellSize As Integer = 40
#End Region

#Region "Member Properties"
    ''' <summary>
    ''' Holds one hints collection per exercise; AcquireHints or ReadExercises rebuilds it, and
    ''' ApplyHints reads it by position.
    ''' </summary>
    Private _myHintsCollections As New MyCollections.TCollection(Of MySystem.Hints)

    Public ReadOnly Property MyValuesTables() As MyCollections.TCollection(Of MyMath.ValuesTable)
        Get
            Return _myValuesTables
        End Get
    End Property

    ''' <summary>
    ''' The setter stores any value; the 1 to 12 bound comes from the grid validator attribute, and
    ''' Rows times Columns is the cell count that AcquireHints passes on.
    ''' </summary>
    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 12})> _
    Public Property Rows() As Integer
        Get
            Return _rows
        End Get
        Set(ByVal value As Integer)
            _rows = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {1, 12})> _
    Public Property Columns() As Integer
        Get
            Return _columns
        End Get
        Set(ByVal value As Integer)
            _columns = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValueDisplayedAs(New String() {"None", "10%", "20%", "25%", "33%", "50%", "100%"})> _
    Public Property Hints() As Enumerations.HintsEnumeration
        Get
            Return _hints
        End Get
        Set(ByVal value As Enumerations.HintsEnumeration)
            _hints = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), New Object() {25, 100})> _
    Public Property CellSize() As Integer
        Get
            Return _cellSize
        End Get
        Set(ByVal value As Integer)
            _cellSize = value
        End Set
    End Property

    Public ReadOnly Property MyHintsCollections() As MyCollections.TCollection(Of MySystem.Hints)
        Get
            Return _myHintsCollections
        End Get
    End Property
#End Region

#Region "Constructors"
    Protected Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Methods"
#Region "Property Grid"
    ''' <summary>
    ''' The tags follow what each value feeds. Rows and Columns set the hint cell count and
    ''' regenerate the set. Hints only affects AcquireHints, which ExerciseSetUpdate calls. In this
    ''' class, Cell Size only reaches RefreshStructure, so a refresh is enough.
    ''' </summary>
    Public Overloads Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        ' Validate parameters.
        If (propGrid Is Nothing) Then Throw New ArgumentNullException("propGrid")

        Dim secondaryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator

        ' Start the categorized collection of properties (this will always be added first).
        secondaryEnum = Me.GetInitialProperties(propGrid)

        ' Add "Rows" which inherits from the generic "Exercise Set" property.
        propEnum = propGrid.AppendProperty(secondaryEnum, 4, "Rows", Me, "Rows")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Comment = "Determines the number of rows in the table. Range 1 to 12."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' Add "Columns" which inherits from the generic "Exercise Set" property.
        propEnum = propGrid.AppendProperty(secondaryEnum, 4, "Columns", Me, "Columns")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Comment = "Determines the number of columns in the table. Range 1 to 12."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        ' Add "Hints" which inherits from the generic "Exercise Set" property.
        propEnum = propGrid.AppendProperty(secondaryEnum, 1, "Hints", Me, "Hints")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("list")
        propEnum.Property.Comment = "Sets the pecentage of solution hints."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate

        ' Add "Cell Size" only (no generic parent in the hierarchy).
        propEnum = propGrid.AppendProperty(secondaryEnum, 5, "Cell Size", Me, "CellSize")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        propEnum.Property.Comment = "Sets the cell size in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid values: 25 - 100"
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh

        ' Return the property collection.
        Return secondaryEnum
    End Function
#End Region

#Region "ExerciseSet Generate/Update"
    ''' <summary>
    ''' Hints are drawn and applied only after the exercises and their structure exist.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' Perform exercise set setup.
        Me.GenerateNewData()

        ' Setup exercise set.
        Me.CreateExercises()
        Me.CreateStructure()

        Me.AcquireHints()
        Me.ApplyHints()
    End Sub

    ''' <summary>
    ''' AcquireHints clears and redraws every collection, so each update produces a new hint pattern
    ''' instead of keeping the earlier one.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        ' Perform calculations.
        Me.CalculateSolutions()
        Me.AcquireHints()
        Me.ApplyHints()
    End Sub

    ''' <summary>
    ''' ApplyShowFirstLast runs before RefreshStructure so that any change it makes is then
    ''' formatted and measured.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdateSecondary()
        Me.ApplyShowFirstLast()
        Me.RefreshStructure()

        MyBase.ExerciseSetUpdateSecondary()
    End Sub

    ''' <summary>
    ''' Does not call AcquireHints, so ApplyHints relies on MyHintsCollections already holding one
    ''' entry per exercise, as ReadExercises leaves it.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Setup exercise set.
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        Me.ApplyHints()
    End Sub
#End Region

#Region "Refresh Methods"
    Public Sub CreateStructure()
        Dim exercise As Items.Exercise

        For Each exercise In Me.Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Overrides Sub Refresh()
        ' Refresh structure.
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    ''' <summary>
    ''' Empty here; a derived class can override it, and ExerciseSetUpdateSecondary calls it before
    ''' refreshing the structure.
    ''' </summary>
    Public Overridable Sub ApplyShowFirstLast()
    End Sub

    Public Sub RefreshStructure()
        ' Declarations
        Dim tableExercise As TableExercise

        ' Refresh structure format.
        For Each tableExercise In Me.Items
            ' Each item must be a TableExercise, and the cell size is passed along with the font
            ' and colours.
            tableExercise.RefreshStructureFormat(Me.Appearance.MyFont, _
                                                 Me.Appearance.MyColor, _
                                                 Me.Appearance.MyKeyColor, _
                                                 Me.CellSize)
            tableExercise.RefreshExerciseNumber(Me.Numbering.MyFont, _
                                                Me.Numbering.MyColor)
        Next

        ' Cycle through the exercises and calculate their dimensions.
        For Each tableExercise In Me.Items
            tableExercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Clearing first stops repeated calls from piling up entries; one collection per exercise
    ''' keeps the positions aligned with Items for ApplyHints. With 5 rows and 5 columns, each draw
    ''' covers 25 cells at the chosen Hints level.
    ''' </summary>
    Public Sub AcquireHints()
        ' Declarations
        Dim exerciseCount As Integer = Me.Columns * Me.Rows
        Dim hints As MySystem.Hints

        ' Clear the previous hints collection.
        Me.MyHintsCollections.Clear()

        ' Acquire random values for each exercise.
        For i As Integer = 0 To Me.Items.Count - 1
            ' Instantiate a new hints collection.
            hints = New MySystem.Hints
            hints.GetRandomHints(exerciseCount, Me.Hints)

            ' Assign the hints collection to the collection.
            Me.MyHintsCollections.Add(hints)
        Next

    End Sub

    Public Sub CalculateSolutions()
        ' Declarations
        Dim exercise As Items.Exercise

        For Each exercise In Me.Items
            exercise.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' Pairing is by position: the third exercise receives the third hints collection, so
    ''' MyHintsCollections needs at least as many entries as Items.
    ''' </summary>
    Public Sub ApplyHints()
        ' Declarations
        Dim tableExercise As TableExercise
        Dim index As Integer

        ' Set hint cells.
        index = 0
        For Each tableExercise In Me.Items
            tableExercise.ApplyHints(Me.MyHintsCollections(index))
            index += 1
        Next
    End Sub
#End Region

#Region "Abstract Methods"
    Public MustOverride Sub CreateExercises()
#End Region

#Region "Header Values"
    ''' <summary>
    ''' count numbers from low to high (a low above high gives high alone), different from one
    ''' another while the range has enough of them, then put in the chosen order.
    ''' </summary>
    Protected Shared Function GetHeaderValues(ByVal low As Integer, ByVal high As Integer, ByVal order As Enumerations.OrderEnumeration, ByVal count As Integer) As Integer()
        low = MyMath.Utilities.CheckMinValue(low, high)
        Dim values As New List(Of Integer)
        For i As Integer = 0 To count - 1
            ' The upper argument is high + 1 so that high itself can be drawn when Next excludes
            ' its upper bound, as Random.Next does.
            Dim value As Integer = MyRandom.Next(low, high + 1)
            Dim tries As Integer = 0
            ' Redraws a repeated value at most 100 times and then keeps it, so a range smaller
            ' than count gives repeats: low 1, high 3 and count 5 return five values, at least two
            ' of them repeats.
            Do While values.Contains(value) AndAlso tries < 100
                value = MyRandom.Next(low, high + 1)
                tries += 1
            Loop
            values.Add(value)
        Next
        ' Ascending sorts, Descending sorts and then reverses, and any other order keeps the
        ' values in the order they were drawn.
        If order = Enumerations.OrderEnumeration.Ascending Then values.Sort()
        If order = Enumerations.OrderEnumeration.Descending Then
            values.Sort()
            values.Reverse()
        End If
        Return values.ToArray()
    End Function
#End Region

#Region "Xml"
    ''' <summary>
    ''' Writes each exercise (its values table and hints) in an Exercises element.
    ''' </summary>
    Protected Function WriteExercises(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        ' Opens and closes the Exercises element itself, in the namespace ReadExercises searches;
        ' each exercise writes inside it and returns the writer to keep using.
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As Items.Exercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' Reads what WriteExercises wrote into MyValuesTables and MyHintsCollections, one entry per
    ''' exercise, for CreateExercises and SetupAfterOpen.
    ''' </summary>
    Protected Sub ReadExercises(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        ' Clearing both collections first means reading replaces earlier entries instead of
        ' appending to them; if no Exercises element is found, both stay empty.
        Me.MyValuesTables.Clear()
        Me.MyHintsCollections.Clear()
        ' With matchSelf set to True the current node itself can match, and only the first
        ' Exercises element found is read.
        Dim exercises As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("Exercises", "http://www.zallalor.com", True)
        If Not exercises.MoveNext() Then Exit Sub
        Dim exercise As System.Xml.XPath.XPathNodeIterator = exercises.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
        ' Each element child of Exercises becomes one exercise and adds exactly one table and one
        ' hints collection, even when a part is missing, which keeps the two lists aligned.
        While exercise.MoveNext()
            Dim table As New MyMath.ValuesTable
            Dim hints As New MySystem.Hints
            Dim part As System.Xml.XPath.XPathNodeIterator = exercise.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            While part.MoveNext()
                Dim child As System.Xml.XPath.XPathNodeIterator = part.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
                If part.Current.LocalName = "ValuesTable" Then
                    ' A missing attribute comes back as an empty string, which CInt rejects with
                    ' an InvalidCastException.
                    table.Columns = CInt(part.Current.GetAttribute("columns", String.Empty))
                    table.Rows = CInt(part.Current.GetAttribute("rows", String.Empty))
                    table.SetCountingValues(CInt(part.Current.GetAttribute("countFrom", String.Empty)), CInt(part.Current.GetAttribute("countBy", String.Empty)), part.Current.GetAttribute("instructions", String.Empty))
                    ' Cell elements fill Cells in document order, starting at index 0.
                    Dim index As Integer = 0
                    While child.MoveNext()
                        table.Cells(index).Value = CInt(child.Current.GetAttribute("value", String.Empty))
                        table.Cells(index).Remainder = CInt(child.Current.GetAttribute("remainder", String.Empty))
                        index += 1
                    End While
                ElseIf part.Current.LocalName = "hints" Then
                    While child.MoveNext()
                        ' The text of each child must convert through CBool, such as True or
                        ' False.
                        hints.Items.Add(New MySystem.Hint With {.Active = CBool(child.Current.Value)})
                    End While
                End If
            End While
            Me.MyValuesTables.Add(table)
            Me.MyHintsCollections.Add(hints)
        End While
    End Sub
#End Region

#Region "Clone"
    ''' <summary>
    ''' Both collections are cloned into the given instance before MyBase.Clone handles the rest,
    ''' and the result of the base clone is returned.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedExerciseSet As TableActivity) As TableActivity
        ' Validate parameters.
        If clonedExerciseSet Is Nothing Then Throw New ArgumentNullException("clonedExerciseSet")

        clonedExerciseSet._myValuesTables = Me.MyValuesTables.Clone
        clonedExerciseSet._myHintsCollections = Me.MyHintsCollections.Clone

        Return MyBase.Clone(clonedExerciseSet)
    End Function
#End Region

#End Region

End Class
