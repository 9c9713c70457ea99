Imports System.Xml
Imports System.Xml.XPath
Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Worksheet of table drills for one operation: the top row holds numbers drawn as TopNumbers
''' asks, the first column numbers drawn as SideNumbers asks, and the student fills in each cell.
''' Rows and Columns count the numbers on each side. The operations' number settings share no base
''' type, so their RangeLow, RangeHigh, Order and GetProperties are called late bound.
''' </summary>
Public MustInherit Class TableDrill(Of TExercise As TableExercise, TTop As {ICloneable, New}, TSide As {ICloneable, New})
    Inherits TableActivity

#Region " Member Variables "

    Private _topNumbers As New TTop
    Private _sideNumbers As New TSide

    ''' <summary>
    ''' The grid labels of the two settings; without their spaces, the element names they are saved
    ''' under.
    ''' </summary>
    Private ReadOnly _topLabel As String
    Private ReadOnly _sideLabel As String

#End Region

#Region " Properties "

    ''' <summary>The range and order of the numbers across the top row.</summary>
    Public Property TopNumbers() As TTop
        Get
            Return _topNumbers
        End Get
        Set(ByVal value As TTop)
            _topNumbers = value
        End Set
    End Property

    ''' <summary>The range and order of the numbers down the first column.</summary>
    Public Property SideNumbers() As TSide
        Get
            Return _sideNumbers
        End Get
        Set(ByVal value As TSide)
            _sideNumbers = value
        End Set
    End Property

#End Region

#Region " Constructor "

    Protected Sub New(ByVal elementName As String, ByVal name As String, ByVal instructionsText As String, ByVal topLabel As String, ByVal sideLabel As String)
        MyBase.New()
        Me.ElementName = elementName
        Me.Name = name
        Instructions.Text = instructionsText
        HasAnswerBank = False
        Appearance.HasAnswerLines = False
        NumberOfExercises = 2
        _topLabel = topLabel
        _sideLabel = sideLabel
    End Sub

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim category As PropertyEnumerator = GetSecondaryProperties(propGrid)
        CObj(Me.TopNumbers).GetProperties(propGrid, category, _topLabel)
        CObj(Me.SideNumbers).GetProperties(propGrid, category, _sideLabel)
        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' One values table per exercise: its header numbers drawn from the two ranges in the chosen
    ''' orders, its cells worked out by the exercise.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        Me.MyValuesTables.Clear()
        For i As Integer = 0 To Me.NumberOfExercises - 1
            Dim table As New MyMath.ValuesTable
            table.Columns = Me.Columns + 1
            table.Rows = Me.Rows + 1
            Dim top() As Integer = GetHeaderValuesFor(Me.TopNumbers, Me.Columns)
            Dim side() As Integer = GetHeaderValuesFor(Me.SideNumbers, Me.Rows)
            For column As Integer = 1 To Me.Columns
                table.Cells(column).Value = top(column - 1)
            Next
            For row As Integer = 1 To Me.Rows
                table.Cells(row * table.Columns).Value = side(row - 1)
            Next
            Me.MyValuesTables.Add(table)
        Next
    End Sub

    ''' <summary>count header numbers drawn as one side's settings ask.</summary>
    Private Shared Function GetHeaderValuesFor(ByVal numbers As Object, ByVal count As Integer) As Integer()
        Return GetHeaderValues(numbers.RangeLow, numbers.RangeHigh, numbers.Order, count)
    End Function

    Public Overrides Sub CreateExercises()
        Me.Items.Clear()
        For i As Integer = 0 To Me.MyValuesTables.Count - 1
            Dim exercise As TExercise = CType(Activator.CreateInstance(GetType(TExercise), Me.MyValuesTables(i)), TExercise)
            exercise.ExerciseIndex = i
            exercise.CalculateSolution()
            Me.Items.Add(exercise)
        Next
    End Sub

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        If item IsNot Nothing AndAlso item.ItemType = Enumerations.ItemTypeEnumeration.Exercise Then
            Dim exercise As TExercise = TryCast(item, TExercise)
            If exercise IsNot Nothing Then Return exercise.Edit()
        End If
        Return False
    End Function

#End Region

#Region " Xml "

    Public Overrides Function WriteElement(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer.WriteStartElement(ElementName, "http://www.zallalor.com")
        writer = WriteSettings(writer)
        writer = MyBase.WriteElement(writer)
        writer = WriteExercises(writer)
        writer.WriteEndElement()
        Return writer
    End Function

    Public Overrides Function WriteOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        writer = WriteSettings(writer)
        writer = MyBase.WriteOptions(writer)
        Return writer
    End Function

    Public Overrides Sub ReadElement(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadSettings(iterator)
        MyBase.ReadElement(iterator)
        ReadExercises(iterator)
    End Sub

    Public Overrides Sub ReadOptions(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        ReadSettings(iterator)
        MyBase.ReadOptions(iterator)
    End Sub

    ''' <summary>Writes the General properties, then the top and side settings.</summary>
    Private Function WriteSettings(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer = XmlUtilities.WriteProperties(writer, Me, "General")
        writer = XmlUtilities.WriteProperties(writer, Me.TopNumbers, _topLabel.Replace(" ", ""))
        Return XmlUtilities.WriteProperties(writer, Me.SideNumbers, _sideLabel.Replace(" ", ""))
    End Function

    Private Sub ReadSettings(ByVal iterator As XPathNodeIterator)
        XmlUtilities.ReadProperties(iterator, Me, "General")
        XmlUtilities.ReadProperties(iterator, Me.TopNumbers, _topLabel.Replace(" ", ""))
        XmlUtilities.ReadProperties(iterator, Me.SideNumbers, _sideLabel.Replace(" ", ""))
    End Sub

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        Dim cln As TableDrill(Of TExercise, TTop, TSide) = CType(Me.MemberwiseClone(), TableDrill(Of TExercise, TTop, TSide))
        cln.TopNumbers = CType(Me.TopNumbers.Clone(), TTop)
        cln.SideNumbers = CType(Me.SideNumbers.Clone(), TSide)
        Return MyBase.Clone(cln)
    End Function

#End Region

End Class
