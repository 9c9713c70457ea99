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
''' Worksheet of counting exercises: rows of ten copies of a picture, and the student writes how
''' many there are. ValueSets(i) backs Items(i); every value set shows the set's picture.
''' </summary>
Public Class CountHowMany
    Inherits ExerciseSet

#Region " Class Variables "

    Private _valueSets As New TCollection(Of CountHowManyValueSet)

#End Region

#Region " Properties "

    Public ReadOnly Property ValueSets() As TCollection(Of CountHowManyValueSet)
        Get
            Return _valueSets
        End Get
    End Property

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)>
    Public Property RangeHigh As Integer = 20

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 100)>
    Public Property RangeLow As Integer = 1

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

        Dim visitor As PropertyEnumerator
        current = propGrid.AppendSubCategory(parent, 1, "Count")
        visitor = propGrid.AppendProperty(current, 1, "Range High", Me, "RangeHigh", "")
        visitor.Property.Comment = "Sets the high end of the value range. Valid values: 1 to 100."
        visitor.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
        visitor = propGrid.AppendProperty(current, 1, "Range Low", Me, "RangeLow", "")
        visitor.Property.Comment = "Sets the low end of the value range. Valid values: 1 to 100."
        visitor.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "CountHowMany"
        Name = "Count How Many"
        Instructions.Text = "Count the pictures and write how many in the box."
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
    ''' Each count is drawn from the range; a count already in the set is drawn again, up to 50
    ''' times, while the range holds enough counts.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Dim low As Integer = MyMath.Utilities.CheckMinValue(RangeLow, RangeHigh)
        ValueSets.Clear()
        DuplicateCount = 0
        For i As Integer = 0 To NumberOfExercises - 1
            Dim valueSet As New CountHowManyValueSet
            For tries As Integer = 0 To 50
                valueSet.CountHowManyValue = MyRandom.Next(low, RangeHigh + 1)
                If Not ValueSets.Any(Function(other) other.CountHowManyValue = valueSet.CountHowManyValue) Then Exit For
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
            Dim exercise As New CountHowManyExercise(ValueSets(i))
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
        For Each exercise As CountHowManyExercise In Items
            exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor, ImageSize)
            exercise.RefreshExerciseNumber(Numbering.MyFont, Numbering.MyColor)
        Next
        For Each exercise As CountHowManyExercise In Items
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
        For Each valueSet As CountHowManyValueSet In ValueSets
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("value", valueSet.CountHowManyValue.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        Next
        writer.WriteEndElement() 'ValueSets
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        Return MyBase.WriteOptions(writer)
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadOptions(iterator)
        Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("ValueSets", "http://www.zallalor.com", True)
        iter.MoveNext()
        iter = iter.Current.SelectChildren(XPathNodeType.Element)
        Do While iter.MoveNext
            Dim valueSet As New CountHowManyValueSet
            valueSet.CountHowManyValue = Integer.Parse(iter.Current.GetAttribute("value", String.Empty), CultureInfo.InvariantCulture)
            ValueSets.Add(valueSet)
        Loop
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "General")
        MyBase.ReadOptions(iterator)
    End Sub

    Public Overrides Function EditItem(ByVal item As Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = ItemTypeEnumeration.Exercise Then
            Dim exercise As CountHowManyExercise = TryCast(item, CountHowManyExercise)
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
        Dim cln As CountHowMany = CType(MemberwiseClone(), CountHowMany)
        cln._valueSets = CType(ValueSets.Clone(), TCollection(Of CountHowManyValueSet))
        cln = CType(MyBase.Clone(cln), CountHowMany)
        Return cln
    End Function

#End Region

End Class
