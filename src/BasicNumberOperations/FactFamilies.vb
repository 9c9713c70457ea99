' Builds a worksheet set of fact-family exercises from random number pairs, lets the user edit
' them, and saves and reloads them as XML. ExerciseSetGenerate fills ValueSets through
' GenerateNewData. CreateExercises then wraps each value set in a FactFamiliesExercise, and
' CreateStructure builds each exercise's table. RefreshStructure applies fonts and colors before
' measuring, so dimensions are set only after formatting. ValueSets is the data that Items is
' rebuilt from, so generation, shuffling and file loading all end by recreating Items from
' ValueSets in index order.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections.Shuffle
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.ComponentModel
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

Namespace BasicNumberOperations
''' <summary>
''' An exercise set whose numbers live in ValueSets, one entry per exercise, with the drawable
''' exercises in the inherited Items collection.
''' </summary>
Public Class FactFamilies
    Inherits DocData.ExerciseSet

#Region " Class Variables "

    ''' <summary>
    ''' Filled by GenerateNewData or ReadElement and reordered by Shuffle; CreateExercises turns it
    ''' into Items position by position.
    ''' </summary>
    Friend Property ValueSets As New MyCollections.TCollection(Of FactFamiliesValueSet)

#End Region

    ' operator
    <Browsable(True)> _
    <PropertyValueDisplayedAs("Addition and Subtraction", "Multiplication and Division")> _
    Public Property Operation As FactFamiliesOperationEnumerations = FactFamiliesOperationEnumerations.AdditionSubtraction

    ''' <summary>
    ''' The grid validator keeps each range bound within 0 to 99, but a low above its high is still
    ''' possible here; GenerateNewData passes each low through MyMath.Utilities.CheckMinValue
    ''' against its high before drawing.
    ''' </summary>
    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)> _
    Public Property FirstValueRangeHigh As Integer = 10

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)> _
    Public Property FirstValueRangeLow As Integer = 1

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)> _
    Public Property SecondValueRangeHigh As Integer = 10

    <Browsable(True)> _
    <PropertyValidator(GetType(PropertyValidatorMinMax), 0, 99)> _
    Public Property SecondValueRangeLow As Integer = 1

#Region " Properties Window Methods "

    ''' <summary>
    ''' Adds the operation checkboxes and the two value-range subcategories under the entries from
    ''' GetInitialProperties, then lets GetFinalProperties append the base entries after them.
    ''' </summary>
    Public Overrides Sub GetProperties(propGrid As PropertyGrid)
        If propGrid Is Nothing Then
            Throw New System.ArgumentNullException("propGrid")
        End If
        Dim parent As PropertyEnumerator = Nothing
        Dim current As PropertyEnumerator = Nothing

        parent = GetInitialProperties(propGrid)

        ' operator(s)
        current = propGrid.AppendProperty(parent, 2, "Operation", Me, "Operation", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
        current.Property.Value.Look = New PropertyCheckboxLook
        ' One row per displayed value, so both options named in the PropertyValueDisplayedAs
        ' attribute get their own checkbox line.
        current.Property.HeightMultiplier = current.Property.Value.GetDisplayedValues().Length
        current.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        ' The note matches GetSelectedOperationArray, which falls back to operation 0 (addition
        ' and subtraction) when neither flag is set.
        current.Property.Comment = "Sets the active operations. NOTE: If no operations are selected, the activity will default to the addition operation."

        Dim propEnum As PropertyEnumerator = Nothing

        current = propGrid.AppendSubCategory(parent, 1, "First Value")
        propEnum = propGrid.AppendProperty(current, 1, "Range High", Me, "FirstValueRangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 0 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum = propGrid.AppendProperty(current, 1, "Range Low", Me, "FirstValueRangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 0 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        current = propGrid.AppendSubCategory(parent, 1, "Second Value")
        propEnum = propGrid.AppendProperty(current, 1, "Range High", Me, "SecondValueRangeHigh", "")
        propEnum.Property.Comment = "Sets the high end of the value range. Valid values: 0 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        propEnum = propGrid.AppendProperty(current, 1, "Range Low", Me, "SecondValueRangeLow", "")
        propEnum.Property.Comment = "Sets the low end of the value range. Valid values: 0 to 99."
        propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Defaults to four exercises with no answer bank and no answer lines.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ElementName = "BasicNumberOperations.FactFamilies"
        Name = "Fact Families"
        Instructions.Text = "Complete each family of facts."
        HasAnswerBank = False
        Appearance.HasAnswerLines = False
        NumberOfExercises = 4
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' The order is required: exercises wrap value sets that must already exist, and tables must be
    ''' built before the base class finishes the set.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' After a file is read, ValueSets already holds the loaded numbers, so only the exercises and
    ''' tables are rebuilt, and they are formatted and measured before the base lays them out at the
    ''' given width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' The base refresh runs first, then every table is reformatted and remeasured with the current
    ''' appearance settings.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Replaces ValueSets with NumberOfExercises new entries, each drawn from the configured ranges
    ''' for a randomly chosen selected operation, retrying draws that repeat an earlier entry.
    ''' </summary>
    Public Overrides Sub GenerateNewData()

        Dim newExerciseValueSet As FactFamiliesValueSet

        Dim selectedOperations As New ArrayList
        selectedOperations = GetSelectedOperationArray()
        If selectedOperations.Count = 0 Then
            Exit Sub
        Else
            ValueSets.Clear()
        End If

        DuplicateCount = 0

        Dim firstLow As Integer = FirstValueRangeLow
        Dim firstHigh As Integer = FirstValueRangeHigh
        Dim secondLow As Integer = SecondValueRangeLow
        Dim secondHigh As Integer = SecondValueRangeHigh

        ' Only the low bounds are adjusted; the highs are used as entered.
        firstLow = MyMath.Utilities.CheckMinValue(firstLow, firstHigh)
        secondLow = MyMath.Utilities.CheckMinValue(secondLow, secondHigh)

        With Me
            Dim firstValue As Integer
            Dim secondValue As Integer
            Dim count As Integer
            Dim counter As Integer
            Dim selectedOperation As Integer
            Dim opCounter As Integer

            For i = 0 To .NumberOfExercises - 1

                newExerciseValueSet = New FactFamiliesValueSet

                ' select operation type
                opCounter = MyRandom.Next(0, selectedOperations.Count)
                selectedOperation = CInt(selectedOperations(opCounter))
                count = 0

                Do

                    ' Passing high + 1 makes the high bound reachable, treating the upper bound as
                    ' exclusive just as the index draw above does; low 1 and high 10 can yield 1
                    ' through 10.
                    firstValue = MyRandom.Next(firstLow, firstHigh + 1)
                    secondValue = MyRandom.Next(secondLow, secondHigh + 1)

                    ' Redraws the second value up to five times to make it differ from the first;
                    ' if the second range is a single number equal to the first value, the equal
                    ' pair is kept.
                    counter = 0
                    Do While (firstValue = secondValue)
                        secondValue = MyRandom.Next(secondLow, secondHigh + 1)
                        counter += 1
                        If counter = 5 Then
                            Exit Do
                        End If
                    Loop

                    ' A zero would divide the family's quotients; it becomes 1, as in quick facts.
                    If selectedOperation = 1 AndAlso firstValue = 0 Then firstValue = 1
                    If selectedOperation = 1 AndAlso secondValue = 0 Then secondValue = 1
                    newExerciseValueSet.FactFamilyType = selectedOperation
                    newExerciseValueSet.Value1 = firstValue
                    newExerciseValueSet.Value2 = secondValue
                    newExerciseValueSet.CalculateSolution()

                    ' A set is added unless it repeats an earlier one. Each repeat increments
                    ' count, and when a repeat arrives with count already at 100, it is added
                    ' anyway and counted in DuplicateCount, so each exercise takes at most 101
                    ' draws.
                    If (Not IsDuplicate(newExerciseValueSet)) Then
                        ValueSets.Add(newExerciseValueSet)
                        Exit Do
                    Else
                        If count = 100 Then
                            ValueSets.Add(newExerciseValueSet)
                            DuplicateCount += 1
                            Exit Do
                        Else
                            count += 1
                        End If
                    End If

                Loop Until (count > 100)      ' this loop prevents program hanging/locking in event that too many duplicates are encountered

            Next
        End With

        ' ShowDuplicates is only ever set here, never cleared, so a previous true value survives a
        ' clean regeneration.
        If DuplicateCount > 0 Then
            ShowDuplicates = True
        End If
    End Sub

    ''' <summary>
    ''' Compares against the sets added so far by Value1, Value2 and ValueResult together. Order
    ''' matters, so 3 and 5 differ from 5 and 3. FactFamilyType is not compared, so the two
    ''' operations clash only when the computed result also matches.
    ''' </summary>
    Private Function IsDuplicate(valueSet As FactFamiliesValueSet) As Boolean
        For i = 0 To ValueSets.Count - 1
            If (ValueSets(i).Value1 = valueSet.Value1) AndAlso (ValueSets(i).Value2 = valueSet.Value2) AndAlso (ValueSets(i).ValueResult = valueSet.ValueResult) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Operation is tested as bit flags, giving a list of 0, 1, or both; with neither flag set it
    ''' returns just 0, so the list is never empty.
    ''' </summary>
    Private Function GetSelectedOperationArray() As ArrayList
        Dim selectedOperations As New ArrayList

        ' check for add/sub
        If (Me.Operation And FactFamiliesOperationEnumerations.AdditionSubtraction) = FactFamiliesOperationEnumerations.AdditionSubtraction Then
            selectedOperations.Add(0)
        End If
        ' check for mult/div
        If (Me.Operation And FactFamiliesOperationEnumerations.MultiplicationDivision) = FactFamiliesOperationEnumerations.MultiplicationDivision Then
            selectedOperations.Add(1)
        End If

        If selectedOperations.Count = 0 Then
            selectedOperations.Add(0)
        End If

        Return selectedOperations
    End Function

    ''' <summary>
    ''' Discards the current Items and creates one exercise per value set, with ExerciseIndex equal
    ''' to the set's position in ValueSets.
    ''' </summary>
    Public Sub CreateExercises()
        Items.Clear()
        Dim newExercise As FactFamiliesExercise
        For i = 0 To Me.ValueSets.Count - 1
            newExercise = New FactFamiliesExercise(Me.ValueSets(i))
            newExercise.ExerciseIndex = i
            Me.Items.Add(newExercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exer As Exercise In Items
            exer.CreateStructure()
        Next
    End Sub

    ''' <summary>
    ''' The second loop needs every table already formatted, because each table's size depends on
    ''' the font applied in the first loop.
    ''' </summary>
    Public Sub RefreshStructure()
        ' must do this loop separately (note the inner loop (RefreshItemsFormat) always starts at the top of the Items collection
        For Each exer As FactFamiliesExercise In Items
            exer.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
            exer.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exer As FactFamiliesExercise In Items
            exer.CalculateDimensions()
        Next
    End Sub

    ''' <summary>
    ''' Reorders ValueSets by a scrambled index list and rebuilds the exercises from the new order,
    ''' so exercise indexes follow the shuffled positions.
    ''' </summary>
    Public Overrides Sub Shuffle()
        ' method needs to shuffle the ValueSets collection and the Items collection

        Dim shuffledValueCollection = New MyCollections.TCollection(Of FactFamiliesValueSet)
        Dim shuffledItemCollection = New Items.ItemCollection

        Dim newValueSet As FactFamiliesValueSet
        Dim newItem As Exercise

        ' fill shuffled collections
        Dim intArray = MyMath.Utilities.GetScrambledIntegers(Me.ValueSets.Count)
        For i = 0 To Me.ValueSets.Count - 1
            ' Each value set is cloned here and again when copied back, so the reordered
            ' collection shares no entries with the old one.
            newValueSet = CType(Me.ValueSets(intArray(i)).Clone(), FactFamiliesValueSet) ' add a newly created item
            shuffledValueCollection.Add(newValueSet)
            newItem = CType(Me.Items(intArray(i)).Clone(), Exercise)
            shuffledItemCollection.Add(newItem)
        Next

        ' now clear and add items in new random order
        Me.ValueSets.Clear()
        Me.Items.Clear()

        ' add shuffled items back to original collections
        For Each valueSet In shuffledValueCollection
            Me.ValueSets.Add(CType(valueSet.Clone(), FactFamiliesValueSet))
        Next

        ' Items is rebuilt from the reordered ValueSets, replacing the cleared collection.
        CreateExercises()
        CreateStructure()

    End Sub

#End Region

#Region " Xml "

    ''' <summary>
    ''' Writes the General properties, then the base ExerciseSet node, then a ValueSets container
    ''' with one child per value set; ReadElement expects this layout.
    ''' </summary>
    Public Overrides Function WriteElement(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        writer.WriteStartElement(ElementName, "http://www.zallalor.com")

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteElement(writer) ' writes the DocData.ExerciseSet node

        ' write ValueSets node
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each ValueSet As FactFamiliesValueSet In ValueSets
            writer = ValueSet.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteEndElement() ' write end tag
        Return writer
    End Function

    ''' <summary>
    ''' Saves only the settings and base options, not the generated value sets.
    ''' </summary>
    Public Overrides Function WriteOptions(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        writer = XmlUtilities.WriteProperties(writer, Me, "General")

        writer = MyBase.WriteOptions(writer)

        Return writer
    End Function

    ''' <summary>
    ''' Restores properties and base data, then appends one value set per element under the first
    ''' ValueSets descendant. Each value set reads its own child elements. ValueSets is not cleared
    ''' first, so it is assumed empty on entry.
    ''' </summary>
    Public Overrides Sub ReadElement(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        Dim parent As XPathNodeIterator
        Dim child As XPathNodeIterator
        Dim newValueSet As FactFamiliesValueSet

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadElement(iterator) ' reads the DocData.ExerciseSet node

        parent = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        parent.MoveNext()

        child = parent.Current.SelectChildren(XPathNodeType.Element)
        ' An empty ValueSets element leaves the collection unchanged.
        If child.Count > 0 Then
            While child.MoveNext
                newValueSet = New FactFamiliesValueSet
                newValueSet.ReadXml(child.Current.SelectChildren(XPathNodeType.Element))
                ValueSets.Add(newValueSet)
            End While
        End If

    End Sub

    ''' <summary>
    ''' The counterpart of WriteOptions: settings only, no value sets.
    ''' </summary>
    Public Overrides Sub ReadOptions(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        If iterator Is Nothing Then
            Exit Sub
        End If

        XmlUtilities.ReadProperties(iterator, Me, "General")

        MyBase.ReadOptions(iterator)

    End Sub

    ''' <summary>
    ''' Opens the editor only for items of exercise type that are FactFamiliesExercise instances;
    ''' anything else, including Nothing, returns False.
    ''' </summary>
    Public Overrides Function EditItem(item As Items.Item) As Boolean
        If (Not item Is Nothing) AndAlso (item.ItemType = ItemTypeEnumeration.Exercise) Then
            Dim factFamiliesExercise = TryCast(item, FactFamiliesExercise)
            If factFamiliesExercise IsNot Nothing Then
                Return factFamiliesExercise.Edit()
            End If
        End If
        Return False
    End Function

#End Region

#Region " Overloaded Methods "

    ''' <summary>
    ''' MemberwiseClone would leave both objects sharing one ValueSets collection, so the copy gets
    ''' its own cloned collection before the base class copies the inherited state.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim cln = CType(Me.MemberwiseClone(), FactFamilies)
        cln.ValueSets = CType(Me.ValueSets.Clone(), MyCollections.TCollection(Of FactFamiliesValueSet))
        ' and all ExerciseSet and DocData stuff
        cln = CType(MyBase.Clone(cln), FactFamilies)
        Return cln
    End Function

#End Region

End Class

''' <summary>
''' One fact-family exercise: it holds its value set and a FactFamiliesTable that lays out and draws
''' it beside the exercise number.
''' </summary>
Public Class FactFamiliesExercise
    Inherits Items.Exercise

#Region " Class Variables "

    Private m_table As New FactFamiliesTable
    Private m_ValueSet As New FactFamiliesValueSet

#End Region

#Region " Constructor "

    Public Sub New(valueSet As FactFamiliesValueSet)
        m_ValueSet = valueSet
    End Sub

#End Region

#Region " Methods "


    ''' <summary>
    ''' The table is built first and then filled from the value set, so the values land in the newly
    ''' built layout.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        ' Method that creates the structure of the exercise
        m_table.Build()
        m_table.ApplyItems(m_ValueSet)
    End Sub


    ''' <summary>
    ''' A missing font falls back to a 12-point sans-serif font so the table can still be formatted.
    ''' </summary>
    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color)
        If font Is Nothing Then
            font = FontUtilities.GetFullStyleSansSerifFont(12)
        End If
        m_table.Refresh(font, color, keyColor)
    End Sub

    ''' <summary>
    ''' Reads the table size, which is current only after RefreshStructureFormat; the outer width
    ''' also includes the numbering area left of the table.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        ' Method that sets InnerHeight and InnerWidth (dimensions) of the exercise
        InnerHeight = m_table.Height
        InnerWidth = m_table.Width
        OuterWidth = m_table.Width + ExerciseNumberingAreaWidth
    End Sub

#End Region

#Region " Location Methods "


    ''' <summary>
    ''' The table starts after the numbering area, so the exercise number sits to its left.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        m_table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
    End Sub

    ''' <summary>
    ''' The table top follows the exercise top as set by the base class.
    ''' </summary>
    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        m_table.SetLocationTop(Me.Top)
    End Sub

#End Region

#Region " Format Display Methods "

    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        m_table.RefreshKeyColor(keyColor)
    End Sub

#End Region

#Region " Editing "

    ''' <summary>
    ''' Shows the two values in the editor titled with the exercise number. On OK it stores the
    ''' typed numbers, recomputes the solution and rebuilds the table; Cancel leaves everything
    ''' unchanged and returns False. CInt throws if a box holds text that cannot convert to an
    ''' integer.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using minMaxDialog As New FactFamiliesEditor()
        minMaxDialog.GroupBox1.Text = Me.ExerciseNumber.Text
        minMaxDialog.TextBox1.Text = CStr(m_ValueSet.Value1)
        minMaxDialog.TextBox2.Text = CStr(m_ValueSet.Value2)
        Dim result As DialogResult = minMaxDialog.ShowDialog()
        If result = Windows.Forms.DialogResult.OK Then
            m_ValueSet.Value1 = CInt(minMaxDialog.TextBox1.Text)
            m_ValueSet.Value2 = CInt(minMaxDialog.TextBox2.Text)
            m_ValueSet.CalculateSolution()

            Me.CreateStructure()

            Return True
        Else
            Return False
        End If
        End Using
    End Function

#End Region

#Region " Position Adjustment Methods "

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_table.AdjustLocationLeft(leftAdjustment)
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_table.AdjustLocationTop(topAdjustment)
    End Sub

#End Region

#Region " Clone "

    ''' <summary>
    ''' The value set, the table and the number label are cloned, so changes to the copy do not
    ''' reach the drawing state of the original.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim cln = CType(Me.MemberwiseClone(), FactFamiliesExercise)
        cln.m_ValueSet = CType(Me.m_ValueSet.Clone(), FactFamiliesValueSet)
        cln.m_table = CType(Me.m_table.Clone(), FactFamiliesTable)
        ' XLabel objects need a special concrete clone method
        cln.ExerciseNumber = CType(Me.ExerciseNumber.Clone(), Components.XLabel)
        Return cln
    End Function

#End Region

#Region " Drawing Methods "

    ''' <summary>
    ''' Draws the number and then the table with the same offsets, zoom and key setting.
    ''' </summary>
    Public Overrides Sub Draw(graphics As System.Drawing.Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As System.Drawing.StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_table.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
    End Sub

#End Region

#Region " Xml Methods "


    ''' <summary>
    ''' Exercises store nothing themselves; FactFamilies.WriteElement saves the value sets they are
    ''' rebuilt from.
    ''' </summary>
    Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function


#End Region

End Class


End Namespace
