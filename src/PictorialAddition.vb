Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of pictorial additions: two groups of the same picture, to be counted and added.
''' ValueSets(i) backs Items(i); every value set shows the set's picture.
''' </summary>
Public Class PictorialAddition
    Inherits ExerciseSet

#Region " Class Variables "

    Private _valueSets As New TCollection(Of PictorialAdditionValueSet)

#End Region

#Region " Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of PictorialAdditionValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    Public Property Addend1 As New PictorialAdditionAddend1

    Public Property Addend2 As New PictorialAdditionAddend2

    Public Property LimitSums As New PictorialAdditionLimitSums

    ''' <summary>The picture counted in every exercise; saved with the set.</summary>
    <Browsable(True)>
    Public Property CurrentImage As Image = ImageUtilities.GetClonedImage(My.Resources.DefaultPicture)

    ''' <summary>Text of the Picture row, whose button opens the Picture Editor.</summary>
    Public Property MyPicture As String = String.Empty

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 10, 60)>
    Public Property ImageSize As Integer = 20

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim current As PropertyEnumerator

        current = propGrid.AppendProperty(parent, 12, "Picture", Me, "MyPicture", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        current.Property.Comment = "To select or modify the picture, click the ellipsis button to display the Picture Editor."
        current = propGrid.AppendProperty(parent, 2, "Picture Size", Me, "ImageSize", "")
        current.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
        current.Property.Tag = PropertyTagEnumeration.Refresh
        current.Property.Comment = "Sets the size of each picture in pixels. Valid values: 10 to 60."

        Addend1.GetProperties(propGrid, parent, "First Addend")
        Addend2.GetProperties(propGrid, parent, "Second Addend")
        LimitSums.GetProperties(propGrid, parent, "Limit Sums")

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "PictorialAddition"
        Name = "Pictorial Addition"
        Instructions.Text = "Count the pictures and write the sum in the box."
        HasAnswerBank = True
        NumberOfExercises = 6
    End Sub

#End Region

#Region " Methods "

    Public Overrides Sub ExerciseSetGenerate()
        GenerateNewData()
        CreateExercises()
        CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        CreateExercises()
        CreateStructure()
        RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        RefreshStructure()
    End Sub

    ''' <summary>
    ''' Each addend is drawn from its range. With Apply Limits the pair is drawn again (up to 100
    ''' times) until its sum lies between the minimum and maximum sums; then a sum in that range
    ''' is drawn and split in two. A pair already in the set is drawn again, up to 50 times.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low1 As Integer = MyMath.Utilities.CheckMinValue(Addend1.RangeLow, Addend1.RangeHigh)
        Dim low2 As Integer = MyMath.Utilities.CheckMinValue(Addend2.RangeLow, Addend2.RangeHigh)
        Dim minimumSum As Integer = MyMath.Utilities.CheckMinValue(LimitSums.MinimumSum, LimitSums.MaximumSum)

        ValueSets.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As New PictorialAdditionValueSet
            For tries As Integer = 0 To 50
                valueSet.Value1 = MyRandom.Next(low1, Addend1.RangeHigh + 1)
                valueSet.Value2 = MyRandom.Next(low2, Addend2.RangeHigh + 1)
                If LimitSums.Limit Then
                    Dim k As Integer = 0
                    Do While (valueSet.Solution < minimumSum OrElse valueSet.Solution > LimitSums.MaximumSum) AndAlso k < 100
                        valueSet.Value1 = MyRandom.Next(low1, Addend1.RangeHigh + 1)
                        valueSet.Value2 = MyRandom.Next(low2, Addend2.RangeHigh + 1)
                        k += 1
                    Loop
                    If k = 100 Then
                        Dim targetSum As Integer = MyRandom.Next(minimumSum, LimitSums.MaximumSum + 1)
                        valueSet.Value1 = MyRandom.Next(targetSum + 1)
                        valueSet.Value2 = targetSum - valueSet.Value1
                    End If
                End If
                If Not ValueSets.Any(Function(other) other.Value1 = valueSet.Value1 AndAlso other.Value2 = valueSet.Value2) Then Exit For
                If tries = 50 Then DuplicateCount += 1
            Next
            ValueSets.Add(valueSet)
        Next
        If DuplicateCount > 0 Then ShowDuplicates = True
    End Sub

    Public Sub CreateExercises()
        Items.Clear()
        For i As Integer = 0 To ValueSets.Count - 1
            ValueSets(i).MyImage = CurrentImage
            Dim exercise As New PictorialAdditionExercise(ValueSets(i))
            exercise.ExerciseIndex = i
            Items.Add(exercise)
        Next
    End Sub

    Public Sub CreateStructure()
        For Each exercise As Exercise In Items
            exercise.CreateStructure()
        Next
    End Sub

    Public Sub RefreshStructure()
        For Each exercise As PictorialAdditionExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ImageSize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As PictorialAdditionExercise In Items
            exercise.CalculateDimensions()
        Next
    End Sub

    ''' <summary>The Picture row's button: the Picture Editor changes the picture of every exercise.</summary>
    Public Overrides Function EditElement1() As Boolean
        Using pictureEditor As New FormPictureEditor()
            pictureEditor.OriginalImage = ImageUtilities.GetClonedImage(CurrentImage)
            If pictureEditor.ShowDialog() = DialogResult.OK AndAlso pictureEditor.ModifiedOriginalImage IsNot Nothing Then
                CurrentImage = ImageUtilities.GetClonedImage(pictureEditor.ModifiedOriginalImage)
                CreateExercises()
                CreateStructure()
                Return True
            End If
        End Using
        Return False
    End Function

#End Region

#Region " Xml "

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteOptions(writer)
        writer.WriteStartElement("ValueSets", "http://www.zallalor.com")
        For Each valueSet As PictorialAdditionValueSet In ValueSets
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("value1", valueSet.Value1.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value2", valueSet.Value2.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        Next
        writer.WriteEndElement() 'ValueSets
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        XmlUtilities.WriteProperties(writer, Addend1, "Addend1")
        XmlUtilities.WriteProperties(writer, Addend2, "Addend2")
        XmlUtilities.WriteProperties(writer, LimitSums, "LimitSums")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadOptions(iterator)
        Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPathNodeType.Element)
        Do While iter.MoveNext
            Dim valueSet As New PictorialAdditionValueSet
            valueSet.Value1 = Integer.Parse(iter.Current.GetAttribute("value1", String.Empty), CultureInfo.InvariantCulture)
            valueSet.Value2 = Integer.Parse(iter.Current.GetAttribute("value2", String.Empty), CultureInfo.InvariantCulture)
            ValueSets.Add(valueSet)
        Loop
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        XmlUtilities.ReadProperties(iterator, Addend1, "Addend1")
        XmlUtilities.ReadProperties(iterator, Addend2, "Addend2")
        XmlUtilities.ReadProperties(iterator, LimitSums, "LimitSums")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As PictorialAdditionExercise = TryCast(item, PictorialAdditionExercise)
            If exercise IsNot Nothing AndAlso exercise.Edit() Then
                AnswerBank.ChangeAnswerBank(exercise.ExerciseIndex, exercise.AcquireFormattedSolution())
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        Dim cln As PictorialAddition = CType(MemberwiseClone(), PictorialAddition)
        cln._valueSets = CType(ValueSets.Clone(), TCollection(Of PictorialAdditionValueSet))
        cln.Addend1 = CType(Addend1.Clone(), PictorialAdditionAddend1)
        cln.Addend2 = CType(Addend2.Clone(), PictorialAdditionAddend2)
        cln.LimitSums = CType(LimitSums.Clone(), PictorialAdditionLimitSums)
        cln = CType(MyBase.Clone(cln), PictorialAddition)
        Return cln
    End Function

#End Region

End Class
