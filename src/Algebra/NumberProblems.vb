Imports System.ComponentModel
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Properties.TypeConverters
Imports VisualHint.SmartPropertyGrid

Namespace Algebra

''' <summary>
''' Worksheet of number problems: a sentence about an unknown number ("Twice a number increased
''' by 5 is 19.") and the number to find. Problems(i) are the forms drawn from, each on or
''' off; ValueSets(i) backs Items(i). The exercises keep their order.
''' </summary>
Public Class NumberProblems
    Inherits ValueSetExerciseSet(Of NumberProblemsValueSet, NumberProblemsExercise)

#Region " Class Variables "

    Private _problems As New TCollection(Of NumberProblem)

#End Region

#Region " Properties "

    Public ReadOnly Property Problems() As TCollection(Of NumberProblem)
        Get
            Return _problems
        End Get
    End Property

    ''' <summary>Always empty: its grid row only hosts the button that opens the problem selector.</summary>
    <TypeConverter(GetType(ConverterGeneric))>
    Public Property EditProblems As String = String.Empty

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property NumberRangeHigh As Integer = 20

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property NumberRangeLow As Integer = 1

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property GivenRangeHigh As Integer = 20

    <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 1, 999)>
    Public Property GivenRangeLow As Integer = 1

#End Region

#Region " Properties Window Methods "

    Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")

        Dim parent As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim propEnum As PropertyEnumerator

        propEnum = propGrid.AppendProperty(parent, PropertyIdEnumeration.ButtonEditElement1, "Edit Problems", Me, "EditProblems", "")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("editbutton")
        propEnum.Property.Tag = PropertyTagEnumeration.Refresh
        propEnum.Property.Comment = "Opens the list of problems to choose which ones the worksheet draws from."

        AppendHighLow(propGrid, parent, "Unknown Number", "NumberRangeHigh", "NumberRangeLow", "range of the number to find", "1 to 999")
        AppendHighLow(propGrid, parent, "Given Number", "GivenRangeHigh", "GivenRangeLow", "range of the number given in each problem", "1 to 999")

        GetFinalProperties(propGrid)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ElementName = "Algebra.NumberProblems"
        Name = "Number Problems"
        Instructions.Text = "Find each number."
        HasAnswerBank = True
        NumberOfExercises = 8
        ExercisesPerRow = "1"
        KeepsOrder = True
        AddProblem("The sum of a number and [a] is [b].", 1, 1, True)
        AddProblem("A number decreased by [a] is [b].", 1, -1, True)
        AddProblem("Twice a number increased by [a] is [b].", 2, 1, True)
        AddProblem("[a] less than twice a number is [b].", 2, -1, True)
        AddProblem("Three times a number increased by [a] is [b].", 3, 1, True)
        AddProblem("[a] less than three times a number is [b].", 3, -1, True)
    End Sub

    Private Sub AddProblem(ByVal text As String, ByVal multiplier As Integer, ByVal sign As Integer, ByVal active As Boolean)
        _problems.Add(New NumberProblem With {.Value = text, .Multiplier = multiplier, .Sign = sign, .Active = active})
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Each exercise takes an active problem at random, a number x and a given number a from their
    ''' ranges, and fills in b = Multiplier * x + Sign * a. A result below zero is drawn again (up
    ''' to 100 times), so "A number decreased by 5 is -2." does not appear while the ranges allow.
    ''' </summary>
    Public Overrides Sub GenerateNewData()
        ValueSets.Clear()
        Dim active As List(Of NumberProblem) = Problems.Where(Function(problem) problem.Active).ToList()
        If active.Count = 0 Then Exit Sub
        Dim numberLow As Integer = MyMath.Utilities.CheckMinValue(NumberRangeLow, NumberRangeHigh)
        Dim givenLow As Integer = MyMath.Utilities.CheckMinValue(GivenRangeLow, GivenRangeHigh)
        For i As Integer = 0 To NumberOfExercises - 1
            Dim problem As NumberProblem = active(MyRandom.Next(active.Count))
            Dim x, a, b As Integer
            For tries As Integer = 0 To 100
                x = MyRandom.Next(numberLow, NumberRangeHigh + 1)
                a = MyRandom.Next(givenLow, GivenRangeHigh + 1)
                b = problem.Multiplier * x + problem.Sign * a
                If b >= 0 Then Exit For
            Next
            Dim valueSet As New NumberProblemsValueSet
            valueSet.ProblemText = problem.Value.Replace("[a]", a.ToString("N0", CultureInfo.CurrentCulture)).Replace("[b]", b.ToString("N0", CultureInfo.CurrentCulture)) & " Find the number."
            valueSet.ProblemSolution = x.ToString("N0", CultureInfo.CurrentCulture)
            ValueSets.Add(valueSet)
        Next
    End Sub

    Protected Overrides Function CreateExercise(ByVal valueSet As NumberProblemsValueSet) As NumberProblemsExercise
        Return New NumberProblemsExercise(valueSet)
    End Function

    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As NumberProblemsExercise)
        exercise.RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
    End Sub

    ''' <summary>Every answer line is as wide as the widest answer.</summary>
    Protected Overrides Sub MeasureExercise(ByVal exercise As NumberProblemsExercise)
        exercise.AnswerLineWidth = Items.OfType(Of NumberProblemsExercise)().Max(Function(e) e.AcquireAnswerLabelWidth())
        exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        exercise.CalculateDimensions()
    End Sub

#End Region

#Region " Xml "

    ''' <summary>The General properties, then whether each form is on.</summary>
    Protected Overrides Function WriteOwnOptions(ByVal writer As XmlTextWriter) As XmlTextWriter
        writer = MyBase.WriteOwnOptions(writer)
        writer.WriteStartElement("Problems", "http://www.zallalor.com")
        For Each problem As NumberProblem In Problems
            writer.WriteStartElement("problem")
            writer.WriteAttributeString("active", problem.Active.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        Next
        writer.WriteEndElement() 'Problems
        Return writer
    End Function

    ''' <summary>The forms are read back in order; each saved flag turns its form on or off.</summary>
    Protected Overrides Sub ReadOwnOptions(ByVal iterator As XPathNodeIterator)
        MyBase.ReadOwnOptions(iterator)
        Dim iter As XPathNodeIterator = iterator.Current.SelectDescendants("Problems", "http://www.zallalor.com", True)
        If iter.MoveNext() Then
            iter = iter.Current.SelectChildren(XPathNodeType.Element)
            Dim index As Integer = 0
            Do While iter.MoveNext AndAlso index < Problems.Count
                Problems(index).Active = Boolean.Parse(iter.Current.GetAttribute("active", String.Empty))
                index += 1
            Loop
        End If
    End Sub

    ''' <summary>The selector ticks the problems in place; OK draws a new worksheet from the ticked ones.</summary>
    Public Overrides Function EditElement1() As Boolean
        Using selector As New ProblemSelector(Problems)
            If selector.ShowDialog() <> DialogResult.OK Then Return False
        End Using
        ExerciseSetGenerate()
        Return True
    End Function

#End Region

#Region " Clone "

    Public Overrides Function Clone() As Object
        Dim cln As NumberProblems = CType(MyBase.Clone(), NumberProblems)
        cln._problems = CType(Problems.Clone(), TCollection(Of NumberProblem))
        Return cln
    End Function

#End Region

End Class

End Namespace
