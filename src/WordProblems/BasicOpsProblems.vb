Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath
Imports VisualHint.SmartPropertyGrid

Namespace WordProblems
    ''' <summary>
    ''' Worksheet of word problems for one operation: each fills one of the operation's default
    ''' templates with two numbers and their result, names and an object, and asks for the number it
    ''' leaves out. The operations' value sets and exercises share no base type, so the members they
    ''' have in common are called late bound.
    ''' </summary>
    Public MustInherit Class BasicOpsProblems(Of TValueSet As {Class, ICloneable, IWriteRead, New}, TExercise As Exercise)
        Inherits WordProblemExerciseSet(Of TValueSet, TExercise)

#Region " Member Variables "

        ''' <summary>The grid names of the two numbers' ranges.</summary>
        Private ReadOnly _firstName As String
        Private ReadOnly _secondName As String

        ''' <summary>The smallest value the range validators allow, told in the grid comments.</summary>
        Private ReadOnly _lowestValue As Integer

        Private ReadOnly _getDefaultTemplates As Func(Of TCollection(Of BasicOpsProblemTemplate))
        Private ReadOnly _getSafetyProblemTemplate As Func(Of BasicOpsProblemTemplate)

#End Region

#Region " Properties "

        ''' <summary>
        ''' The ranges of the two numbers drawn; each operation declares them with its own defaults
        ''' and validator limits.
        ''' </summary>
        Public MustOverride Property FirstValueMin As Integer
        Public MustOverride Property FirstValueMax As Integer
        Public MustOverride Property SecondValueMin As Integer
        Public MustOverride Property SecondValueMax As Integer

        <Browsable(True), PropertyValueDisplayedAs("All Numbers as Numerals", "Numbers Less Than Ten as Words", "Numbers to Twenty as Words", "All Numbers as Words")>
        Public Property NumberFormat As NumberFormatType = NumberFormatType.AllNumbersAsNumerals

#End Region

#Region " Constructor "

        Protected Sub New(ByVal elementName As String, ByVal name As String, ByVal firstName As String, ByVal secondName As String, ByVal lowestValue As Integer, _
                          ByVal getDefaultTemplates As Func(Of TCollection(Of BasicOpsProblemTemplate)), ByVal getSafetyProblemTemplate As Func(Of BasicOpsProblemTemplate))
            Me.ElementName = elementName
            Me.Name = name
            _firstName = firstName
            _secondName = secondName
            _lowestValue = lowestValue
            _getDefaultTemplates = getDefaultTemplates
            _getSafetyProblemTemplate = getSafetyProblemTemplate
        End Sub

#End Region

#Region " Properties Window Methods "

        Public Overrides Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then Throw New ArgumentNullException("propGrid")
            Dim initialProperty As PropertyEnumerator = GetInitialProperties(propGrid)
            Dim format As PropertyEnumerator = propGrid.AppendProperty(initialProperty, 3, "Number Format", Me, "NumberFormat", "")
            format.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
            format.Property.Value.Look = New PropertyRadioButtonLook
            format.Property.HeightMultiplier = format.Property.Value.GetDisplayedValues.Length
            format.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            format.Property.Comment = "Sets whether the numbers in the problems are written as numerals or as words."
            AppendRange(propGrid, initialProperty, _firstName, "FirstValueMin", "FirstValueMax")
            AppendRange(propGrid, initialProperty, _secondName, "SecondValueMin", "SecondValueMax")
            GetFinalProperties(propGrid)
        End Sub

        Private Overloads Sub AppendRange(propGrid As PropertyGrid, parent As PropertyEnumerator, category As String, minName As String, maxName As String)
            Dim currentCategory As PropertyEnumerator = propGrid.AppendSubCategory(parent, 1, category)
            Dim currentProperty As PropertyEnumerator = propGrid.AppendProperty(currentCategory, 5, "Minimum", Me, minName, "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the smallest " & category.ToLowerInvariant() & ". Valid values: " & _lowestValue & " to 9999"
            currentProperty = propGrid.AppendProperty(currentCategory, 5, "Maximum", Me, maxName, "")
            currentProperty.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            currentProperty.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            currentProperty.Property.Comment = "Sets the largest " & category.ToLowerInvariant() & ". Valid values: " & _lowestValue & " to 9999"
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Each problem takes a random active template (the safety template when none is), two
        ''' different names of either gender, two male and two female names, an object, and
        ''' numbers from the ranges (a minimum above its maximum comes down to it), which SetValues
        ''' turns into the problem's values and result.
        ''' </summary>
        Public Overrides Sub GenerateNewData()
            Dim templates As TCollection(Of BasicOpsProblemTemplate) = ProblemUtilities.GetActiveTemplatesCollection(_getDefaultTemplates())
            If templates.Count = 0 Then templates.Add(_getSafetyProblemTemplate())
            Dim defaultNames As TCollection(Of ProblemName) = ProblemUtilities.GetDefaultNames()
            Dim names As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(defaultNames, "mixed")
            Dim maleNames As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(defaultNames, "male")
            Dim femaleNames As TCollection(Of ProblemName) = ProblemUtilities.GetActiveNamesCollection(defaultNames, "female")
            Dim objects As TCollection(Of ProblemObject) = ProblemUtilities.GetActiveObjectsCollection(ProblemUtilities.GetDefaultObjects())
            Dim firstMin As Integer = CheckMinValue(FirstValueMin, FirstValueMax)
            Dim secondMin As Integer = CheckMinValue(SecondValueMin, SecondValueMax)

            Me.ValueSets.Clear()
            For i As Integer = 0 To Me.NumberOfExercises - 1
                Dim valueSet As New TValueSet
                Dim problem As Object = valueSet
                problem.ProblemTemplate = templates(MyRandom.Next(templates.Count)).Text
                Dim pair As Integer() = TwoIndexes(names.Count)
                problem.Name1 = names(pair(0)).Name
                problem.Name2 = names(pair(1)).Name
                pair = TwoIndexes(maleNames.Count)
                problem.NameMale1 = maleNames(pair(0)).Name
                problem.NameMale2 = maleNames(pair(1)).Name
                pair = TwoIndexes(femaleNames.Count)
                problem.NameFemale1 = femaleNames(pair(0)).Name
                problem.NameFemale2 = femaleNames(pair(1)).Name
                Dim problemObject As ProblemObject = objects(MyRandom.Next(objects.Count))
                problem.SingularObject = problemObject.Singular
                problem.PluralObject = problemObject.Plural
                problem.NumberFormat = NumberFormat
                Dim first As Integer = MyRandom.Next(firstMin, FirstValueMax + 1)
                Dim second As Integer = MyRandom.Next(secondMin, SecondValueMax + 1)
                SetValues(valueSet, first, second)
                problem.CreateQuestion()
                Me.ValueSets.Add(valueSet)
            Next
        End Sub

        ''' <summary>
        ''' Sets the problem's Value1, Value2 and Result from the first and second numbers drawn.
        ''' </summary>
        Protected MustOverride Sub SetValues(ByVal valueSet As TValueSet, ByVal first As Integer, ByVal second As Integer)

        ''' <summary>
        ''' Two different positions below count (count is at least 2, as the name lists are).
        ''' </summary>
        Private Function TwoIndexes(count As Integer) As Integer()
            Dim first As Integer = MyRandom.Next(count)
            Dim second As Integer = (first + 1 + MyRandom.Next(count - 1)) Mod count
            Return {first, second}
        End Function

#End Region

    End Class
End Namespace
