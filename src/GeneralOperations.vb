' Builds and lays out a set of exercises with no settings of its own: the property grid shows only
' the shared initial properties, and derived classes supply just CreateExercises. Generating calls
' GenerateNewData, then creates and structures the exercises before the base generation runs.
' Reopening a set creates, structures and lays out the exercises before the base setup. Layout
' formats each exercise with one shared currency alignment factor, applies one common answer-line
' width, and then measures every exercise.
Imports VisualHint.SmartPropertyGrid

Public MustInherit Class GeneralOperations
    Inherits DocData.ExerciseSet

#Region "Member Variables"
#End Region

#Region "Member Properties"
#End Region

#Region "Constructors"
#End Region

#Region "Methods"
#Region "Property Grid"
    Public Overloads Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        ' Validate parameters.
        If (propGrid Is Nothing) Then Throw New ArgumentNullException("propGrid")

        Dim secondaryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' Start the categorized collection of properties (this will always be added first).
        secondaryEnum = Me.GetInitialProperties(propGrid)

        ' Return the property collection.
        Return secondaryEnum
    End Function
#End Region

#Region "ExerciseSet Generate/Update"
    ''' <summary>
    ''' Exercises are created before their structure is built, and the base generation runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' Perform exercise set setup.
        Me.GenerateNewData()

        ' Setup exercise set.
        Me.CreateExercises()
        Me.CreateStructure()

        ' Perform exercise set generation.
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' RefreshStructure runs before the base setup receives the width, so the reopened exercises
    ''' are already formatted and measured.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Setup exercise set.
        Me.CreateExercises()
        Me.CreateStructure()
        Me.RefreshStructure()

        ' Call parent setup.
        MyBase.SetupAfterOpen(width)
    End Sub
#End Region

#Region "Refresh Methods"
    Public Sub CreateStructure()
        Dim exercise As Items.Exercise

        For Each exercise In Me.Items
            ' Unlike the orientation-aware set, each structure is built with no arguments.
            exercise.CreateStructure()
        Next
    End Sub

    Public Overrides Sub Refresh()
        ' Refresh structure.
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    Public Sub RefreshStructure()
        ' Declarations
        Dim gpExercise As GeneralExercise
        Dim currencyAlignmentFactor As Integer = Me.AcquireCurrencyAlignmentFactor()

        ' Refresh structure format.
        For Each gpExercise In Me.Items
            ' Each item must be a GeneralExercise, and all of them share the one alignment factor.
            gpExercise.CurrencyAlignmentFactor = currencyAlignmentFactor
            gpExercise.RefreshStructureFormat(Me.Appearance.MyFont, _
                                              Me.Appearance.MyColor, _
                                              Me.Appearance.MyKeyColor)
            gpExercise.RefreshExerciseNumber(Me.Numbering.MyFont, _
                                             Me.Numbering.MyColor)
        Next

        ' Set answer lines.
        Me.SetAnswerLines()

        ' Cycle through the exercises and calculate their dimensions.
        For Each gpExercise In Me.Items
            ' Measured only after SetAnswerLines has fixed the common answer-line width.
            gpExercise.CalculateDimensions()
        Next

    End Sub

    Public Sub CalculateSolutions()
        ' Declarations
        Dim exercise As Items.Exercise

        ' Calculate solutions.
        For Each exercise In Me.Items
            exercise.CalculateSolution()
        Next
    End Sub

    ''' <summary>
    ''' With label widths 12, 8 and 15, every exercise gets an answer-line width of 15; an empty set
    ''' leaves nothing to update.
    ''' </summary>
    Public Sub SetAnswerLines()
        ' Declarations
        Dim exercise As Items.Exercise
        Dim maxWidth As Integer
        Dim ansLabelWidth As Integer

        ' Get the answer label width.
        For Each exercise In Me.Items
            ansLabelWidth = exercise.AcquireAnswerLabelWidth()
            If ansLabelWidth > maxWidth Then
                maxWidth = ansLabelWidth
            End If
        Next

        ' Set answer line options for each exercise.
        For Each exercise In Me.Items
            exercise.AnswerLineWidth = maxWidth
            exercise.SetAnswerLineOptions(Me.Appearance.AnswerLines)
        Next
    End Sub
#End Region

#Region "Abstract Methods"
    Public MustOverride Sub CreateExercises()
#End Region

#Region "Overridden Abstract Methods"
    Public Overrides Function Clone() As Object
        Return Nothing
    End Function

    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
        Return False
    End Function

    Public Overrides Sub GenerateNewData()
    End Sub
#End Region

#End Region
End Class
