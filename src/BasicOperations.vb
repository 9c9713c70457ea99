Imports VisualHint.SmartPropertyGrid

''' <summary>
''' Base for the two-operand sets (addition, subtraction, multiplication, division and their
''' mix). Each exercise wraps one NumberGroup of NumberSet; HiddenValues holds, per exercise, which
''' part is left blank (0 first value, 1 second value, 2 answer).
''' </summary>
Public MustInherit Class BasicOperations
    Inherits DocData.ExerciseSet

#Region "Constants"
    ''' <summary>Lowest operand value the grid accepts.</summary>
    Public Const LOWVALUE As Integer = 0
    ''' <summary>Highest operand value the grid accepts.</summary>
    Public Const HIGHVALUE As Integer = 999
    ''' <summary>HiddenValues entry that leaves the answer blank.</summary>
    Private Const HiddenAnswer As Integer = 2
#End Region

#Region "Member Properties"
    Public Property NumberSet As New MyMath.NumberSet

    Private _hiddenValues As New MyCollections.TCollection(Of Integer)
    Public ReadOnly Property HiddenValues As MyCollections.TCollection(Of Integer)
        Get
            Return _hiddenValues
        End Get
    End Property
#End Region

#Region "Constructors"
    Protected Sub New()
        Me.HasAnswerBank = True
    End Sub
#End Region

#Region "Property Grid"
    ''' <summary>Starts the category with the shared rows and the exercise orientation.</summary>
    Public Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
        Dim secondaryEnum As PropertyEnumerator = GetInitialProperties(propGrid)
        Dim propEnum As PropertyEnumerator = propGrid.AppendProperty(secondaryEnum, 3, "Exercise Orientation", Me, "Orientation")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the exercise orientation."
        Return secondaryEnum
    End Function
#End Region

#Region "ExerciseSet Generate/Update"
    Public Overrides Sub ExerciseSetGenerate()
        Me.GenerateNewData()
        ' New data gets a fresh hidden-value list: every exercise asks for its answer.
        Me.HiddenValues.Clear()
        For i As Integer = 0 To Me.NumberSet.Groups.Count - 1
            Me.HiddenValues.Add(HiddenAnswer)
        Next
        Me.SetRounding()
        Me.SetFormatting()
        Me.CreateExercises()
        Me.CreateStructure()
        MyBase.ExerciseSetGenerate()
    End Sub

    Public Overrides Sub ExerciseSetUpdate()
        Me.SetRounding()
        Me.SetFormatting()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.CalculateSolutions()
        MyBase.ExerciseSetUpdate()
    End Sub

    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        Me.SetRounding()
        Me.SetFormatting()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()
        MyBase.SetupAfterOpen(width)
    End Sub

    ''' <summary>
    ''' Whole-number operands are taken over unchanged. Sets with rounding override this.
    ''' </summary>
    Public Overridable Sub SetRounding()
        For Each group As MyMath.NumberGroup In Me.NumberSet.Groups
            For Each number As MyMath.Number In group.Numbers
                number.ModifiedValue = CDec(number.GeneratedValue)
                number.Rounded = False
            Next
        Next
    End Sub

    Public Overridable Sub SetFormatting()
        For Each group As MyMath.NumberGroup In Me.NumberSet.Groups
            For Each number As MyMath.Number In group.Numbers
                number.DecimalPadding = True
                number.Currency = False
                number.SetDecimalFormatting()
            Next
        Next
    End Sub

    ''' <summary>Builds one exercise per NumberSet group, in group order.</summary>
    Public MustOverride Sub CreateExercises()

    ''' <summary>
    ''' Value groups and hidden values are shuffled with the same order, so each exercise keeps its
    ''' blank; the exercises are then rebuilt from the new order.
    ''' </summary>
    Public Overrides Sub Shuffle()
        Dim count As Integer = Me.NumberSet.Groups.Count
        Dim order As MyCollections.TCollection(Of Integer) = Utilities.GetScrambledIntegers(count)
        Dim groups As New List(Of MyMath.NumberGroup)
        Dim hidden As New List(Of Integer)
        For i As Integer = 0 To count - 1
            groups.Add(Me.NumberSet.Groups(order(i)))
            If order(i) < Me.HiddenValues.Count Then hidden.Add(Me.HiddenValues(order(i))) Else hidden.Add(HiddenAnswer)
        Next
        Me.NumberSet.Groups.Clear()
        Me.HiddenValues.Clear()
        For i As Integer = 0 To count - 1
            Me.NumberSet.Groups.Add(groups(i))
            Me.HiddenValues.Add(hidden(i))
        Next
        Me.CreateExercises()
        Me.CreateStructure()
    End Sub
#End Region

#Region "Refresh Methods"
    ''' <summary>Gives each exercise its hidden value, then builds its labels in the set's orientation.</summary>
    Public Sub CreateStructure()
        Dim index As Integer
        For Each exercise As BasicOperationsExercise In Me.Items
            If index < Me.HiddenValues.Count Then exercise.HiddenValue = Me.HiddenValues(index) Else exercise.HiddenValue = HiddenAnswer
            exercise.CreateStructure(Me.Orientation)
            index += 1
        Next
    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    Public Sub RefreshStructure()
        For Each exercise As BasicOperationsExercise In Me.Items
            exercise.RefreshStructureFormat(Me.Appearance.MyFont, Me.Appearance.MyColor, Me.Appearance.MyKeyColor)
            exercise.RefreshExerciseNumber(Me.Numbering.MyFont, Me.Numbering.MyColor)
        Next
        Me.SetAnswerLines()
        ' Measured after the answer lines are set, so every exercise gets the shared line width.
        For Each exercise As BasicOperationsExercise In Me.Items
            exercise.CalculateDimensions()
        Next
    End Sub

    Public Sub CalculateSolutions()
        For Each exercise As Items.Exercise In Me.Items
            exercise.CalculateSolution()
        Next
    End Sub

    ''' <summary>Every answer line takes the width of the widest answer label.</summary>
    Public Sub SetAnswerLines()
        Dim maxWidth As Integer
        For Each exercise As Items.Exercise In Me.Items
            If exercise.AcquireAnswerLabelWidth() > maxWidth Then maxWidth = exercise.AcquireAnswerLabelWidth()
        Next
        For Each exercise As Items.Exercise In Me.Items
            exercise.AnswerLineWidth = maxWidth
            exercise.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next
    End Sub
#End Region

#Region "Xml"
    ''' <summary>
    ''' Writes the Exercises element (one child per exercise) and the HiddenValues element.
    ''' </summary>
    Protected Function WriteExercisesAndHiddenValues(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        writer.WriteStartElement("Exercises", "http://www.zallalor.com")
        For Each exercise As Items.Exercise In Me.Items
            writer = exercise.WriteXml(writer)
        Next
        writer.WriteEndElement()

        writer.WriteStartElement("HiddenValues", "http://www.zallalor.com")
        For Each value As Integer In Me.HiddenValues
            writer.WriteElementString("value", CStr(value))
        Next
        writer.WriteEndElement()
        Return writer
    End Function

    ''' <summary>Reads what WriteExercisesAndHiddenValues wrote into NumberSet and HiddenValues.</summary>
    Protected Sub ReadExercisesAndHiddenValues(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
        Me.NumberSet.ReadGroups(iterator)
        Dim hiddenIterator As System.Xml.XPath.XPathNodeIterator = iterator.Current.SelectDescendants("HiddenValues", "http://www.zallalor.com", True)
        If hiddenIterator.MoveNext() Then
            hiddenIterator = hiddenIterator.Current.SelectChildren(System.Xml.XPath.XPathNodeType.Element)
            While hiddenIterator.MoveNext()
                Me.HiddenValues.Add(MyMath.Utilities.IntegerStringToInvariantInteger(hiddenIterator.Current.Value))
            End While
        End If
    End Sub
#End Region

#Region "Clone"
    ''' <summary>The hidden-value list is copied so the clone keeps its own blanks.</summary>
    Public Overloads Function Clone(ByVal clonedSet As BasicOperations) As BasicOperations
        If clonedSet Is Nothing Then Throw New ArgumentNullException("clonedSet")
        clonedSet._hiddenValues = New MyCollections.TCollection(Of Integer)
        For Each value As Integer In Me.HiddenValues
            clonedSet._hiddenValues.Add(value)
        Next
        Return DirectCast(MyBase.Clone(clonedSet), BasicOperations)
    End Function
#End Region

End Class
