Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of counting tables: each table counts from a start number by a step, cell by cell,
''' and the student fills the cells that are not given as hints.
''' </summary>
Public Class CountingTable
    Inherits TableActivity

#Region " Properties "

    ''' <summary>
    ''' The validator keeps the Count From high end between -999 and 999. The comment text set in
    ''' GetProperties quotes the same range, so a change here must be made there too.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property CountFromRangeHigh As Integer = 10

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -999, 999)>
    Public Property CountFromRangeLow As Integer = 1

    ''' <summary>
    ''' Count By is kept between -99 and 99, so a negative step can be drawn as well as a positive
    ''' one. GetProperties quotes this range in its comment text.
    ''' </summary>
    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property CountByRangeHigh As Integer = 5

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), -99, 99)>
    Public Property CountByRangeLow As Integer = 1

    ''' <summary>
    ''' True shows the first and last numbers of each table as given values.
    ''' </summary>
    <Browsable(True), PropertyValueDisplayedAs("", "")>
    Public Property ShowFirstLast As Boolean = True

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "CountingTable"
        Name = "Counting Tables"
        Instructions.Text = "Complete each counting table."
        HasAnswerBank = False
        ' There is no answer bank and there are no answer lines, because the student writes the
        ' answers in the table cells themselves.
        Appearance.HasAnswerLines = False
        NumberOfExercises = 2
    End Sub

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim category As PropertyEnumerator = GetSecondaryProperties(propGrid)
        Dim current As PropertyEnumerator
        Dim propEnum As PropertyEnumerator

        ' ShowFirstLast is the only option here shown as a check box. It carries
        ' ExerciseSetUpdateSecondary rather than ExerciseSetGenerate, which matches
        ' ApplyShowFirstLast: that method passes the option to the built exercises without
        ' touching MyValuesTables.
        current = propGrid.AppendProperty(category, 2, "Show First and Last", Me, "ShowFirstLast", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        current.Property.Value.Look = New PropertyCheckboxLook()
        current.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdateSecondary
        current.Property.Comment = "Determines whether the first and last numbers of each table are shown."

        ' The four range properties go under two subcategories, each tagged ExerciseSetGenerate.
        ' These ranges are read only in GenerateNewData, so a new range shows only in newly drawn
        ' tables.
        current = propGrid.AppendSubCategory(category, 1, "Count From")
        propEnum = propGrid.AppendProperty(current, 1, "Range High", Me, "CountFromRangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: -999 to 999."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum = propGrid.AppendProperty(current, 1, "Range Low", Me, "CountFromRangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: -999 to 999."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        current = propGrid.AppendSubCategory(category, 1, "Count By")
        propEnum = propGrid.AppendProperty(current, 1, "Range High", Me, "CountByRangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: -99 to 99."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate
        propEnum = propGrid.AppendProperty(current, 1, "Range Low", Me, "CountByRangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: -99 to 99."
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' One table per exercise, Columns by Rows cells, counting from a start by a step (never 0
    ''' while the range holds another step). Its instructions name both: "Count by 5s from 3."
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ' Each low end passes through CheckMinValue together with its high end, and the result is
        ' the lower bound given to Next.
        Dim fromLow As Integer = MyMath.Utilities.CheckMinValue(CountFromRangeLow, CountFromRangeHigh)
        Dim byLow As Integer = MyMath.Utilities.CheckMinValue(CountByRangeLow, CountByRangeHigh)
        Me.MyValuesTables.Clear()
        For i As Integer = 0 To Me.NumberOfExercises - 1
            ' Each upper bound is RangeHigh + 1 so that the high end itself can be drawn where
            ' Next excludes its upper bound. With the defaults, countFrom is 1 to 10 and countBy
            ' is 1 to 5.
            Dim countFrom As Integer = MyRandom.Next(fromLow, CountFromRangeHigh + 1)
            Dim countBy As Integer = MyRandom.Next(byLow, CountByRangeHigh + 1)
            Dim tries As Integer = 0
            ' A zero step is redrawn up to 100 times. With Count By set to -2 through 2, each draw
            ' is zero one time in five, so a zero almost never survives. If 0 is the only value in
            ' the range, the loop ends after 100 tries and the table keeps step 0.
            Do While countBy = 0 AndAlso tries < 100
                countBy = MyRandom.Next(byLow, CountByRangeHigh + 1)
                tries += 1
            Loop
            Dim table As New MyMath.ValuesTable
            ' Every table takes the set's Columns and Rows, so all tables in one set have the same
            ' shape.
            table.Columns = Me.Columns
            table.Rows = Me.Rows
            ' The instructions are built after the zero check, so they name the step actually
            ' used. N0 gives whole numbers in the current culture; for example, step -2 from 20
            ' gives "Count by -2s from 20." in a culture that writes the minus as a hyphen.
            table.SetCountingValues(countFrom, countBy, "Count by " & countBy.ToString("N0", Globalization.CultureInfo.CurrentCulture) & "s from " & countFrom.ToString("N0", Globalization.CultureInfo.CurrentCulture) & ".")
            Me.MyValuesTables.Add(table)
        Next
    End Sub

    Public Overrides Sub CreateExercises()
        ' Items is rebuilt from MyValuesTables, with one exercise per table in the same order.
        ' ExerciseIndex records the position i of the table each exercise came from.
        Me.Items.Clear()
        For i As Integer = 0 To Me.MyValuesTables.Count - 1
            Dim exercise As New CountingTableExercise(Me.MyValuesTables(i), ShowFirstLast)
            exercise.ExerciseIndex = i
            Me.Items.Add(exercise)
        Next
    End Sub

    ''' <summary>
    ''' Neither the tables nor the membership of Items change here; each existing exercise is only
    ''' passed the current ShowFirstLast.
    ''' </summary>
    Public Overrides Sub ApplyShowFirstLast()
        For Each exercise As CountingTableExercise In Me.Items
            exercise.ApplyShowFirstLast(ShowFirstLast)
        Next
    End Sub

    ''' <summary>
    ''' Returns False for Nothing, for items that are not exercises, and for exercises of another
    ''' class; otherwise it returns the result of the exercise's own Edit.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As CountingTableExercise = TryCast(item, CountingTableExercise)
            If exercise IsNot Nothing Then Return exercise.Edit()
        End If
        Return False
    End Function

#End Region

#Region " Xml "

    ''' <summary>
    ''' Writes the element in the namespace shown, then the General properties, the base class's
    ''' data and the exercises. ReadElement reads them back in this same order. A missing writer
    ''' throws, while the read methods return quietly on a missing iterator.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteElement(writer)
        writer = WriteExercises(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>
    ''' The options form leaves out the exercises and carries only the settings; ReadOptions reads
    ''' the same two parts in the same order.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadElement(iterator)
        ReadExercises(iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' MemberwiseClone copies the range settings and ShowFirstLast. The copy is then handed to the
    ''' base Clone overload, whose result is returned.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Return MyBase.Clone(CType(Me.MemberwiseClone(), CountingTable))
    End Function

#End Region

End Class
