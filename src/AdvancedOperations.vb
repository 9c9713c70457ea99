' Builds and lays out a set of exercises that share orientation, rounding, decimal-place and
' formatting settings, and leaves those settings and exercise creation to derived classes.
' Generating draws new data first. Updating keeps the data but recalculates solutions. Reopening a
' saved set rebuilds the exercises and their layout without either step. Layout runs in a fixed
' order: format every exercise with one shared currency alignment factor, give all of them one
' answer-line width, and only then measure them.
Imports VisualHint.SmartPropertyGrid

Public MustInherit Class AdvancedOperations
    Inherits DocData.ExerciseSet

#Region "Member Variables"
#End Region

#Region "Member Properties"
    Public Property NumberSet As New MyMath.NumberSet

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Marks the set as having an answer bank whose entries can be reordered; a derived constructor
    ''' body runs after this and can change either flag.
    ''' </summary>
    Protected Sub New()
        Me.HasAnswerBank = True
        Me.HasOrderableAnswerBank = True
    End Sub
#End Region

#Region "Methods"
#Region "Property Grid"
    ''' <summary>
    ''' Adds an Orientation radio list to the shared initial properties; its ExerciseSetUpdate tag
    ''' fits that ExerciseSetUpdate rebuilds each exercise's structure from Orientation.
    ''' </summary>
    Public Overloads Function GetSecondaryProperties(ByVal propGrid As PropertyGrid) As PropertyEnumerator
        ' Validate parameters.
        If (propGrid Is Nothing) Then Throw New ArgumentNullException("propGrid")

        Dim secondaryEnum As PropertyEnumerator = Nothing
        Dim propEnum As PropertyEnumerator = Nothing

        ' Start the categorized collection of properties (this will always be added first).
        secondaryEnum = GetInitialProperties(propGrid)

        ' Add "Exercise Orientation" only (no generic parent in the hierarchy).
        propEnum = propGrid.AppendProperty(secondaryEnum, 3, "Exercise Orientation", Me, "Orientation")
        propEnum.Property.Feel = propGrid.GetRegisteredFeel("radiobutton")
        propEnum.Property.Value.Look = New PropertyRadioButtonLook
        propEnum.Property.HeightMultiplier = propEnum.Property.Value.GetDisplayedValues.Length
        propEnum.Property.Tag = Enumerations.PropertyTagEnumeration.ExerciseSetUpdate
        propEnum.Property.Comment = "Sets the exercise orientation."

        ' Return the property collection.
        Return secondaryEnum
    End Function
#End Region

#Region "ExerciseSet Generate/Update"
    ''' <summary>
    ''' New data is drawn first, and the three settings are applied before the exercises are created
    ''' and structured; the base generation runs last.
    ''' </summary>
    Public Overrides Sub ExerciseSetGenerate()
        ' Perform exercise set setup.
        Me.GenerateNewData()

        ' Setup exercise set.
        Me.SetRounding()
        Me.SetDecimalPlaces()
        Me.SetFormatting()
        Me.CreateExercises()
        Me.CreateStructure()

        ' Perform exercise set generation.
        MyBase.ExerciseSetGenerate()
    End Sub

    ''' <summary>
    ''' Unlike generation, keeps the current data and runs CalculateSolutions once the structure has
    ''' been rebuilt.
    ''' </summary>
    Public Overrides Sub ExerciseSetUpdate()
        ' Perform exercise set setup.
        Me.SetRounding()
        Me.SetDecimalPlaces()
        Me.SetFormatting()
        Me.CreateExercises()
        Me.CreateStructure()
        Me.CalculateSolutions()

        ' Perform exercise set update.
        MyBase.ExerciseSetUpdate()
    End Sub

    ''' <summary>
    ''' Skips SetDecimalPlaces and solution calculation, and adds RefreshStructure so the reopened
    ''' exercises are formatted and measured before the base setup receives the width.
    ''' </summary>
    Public Overrides Sub SetupAfterOpen(ByVal width As Integer)
        ' Setup exercise set.
        Me.SetRounding()
        Me.SetFormatting()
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
            exercise.CreateStructure(Me.Orientation)
        Next
    End Sub

    Public Overrides Sub Refresh()
        ' Refresh structure.
        MyBase.Refresh()
        Me.RefreshStructure()
    End Sub

    Public Sub RefreshStructure()
        ' Declarations
        Dim advExercise As AdvancedOperationsExercise
        ' Computed once for the whole set, so every exercise receives the same factor.
        Dim currencyAlignmentFactor As Integer = Me.AcquireCurrencyAlignmentFactor()
        
        ' Refresh structure format.
        For Each advExercise In Me.Items
            ' Each item must be an AdvancedOperationsExercise, because the loop variable is typed
            ' that way.
            advExercise.CurrencyAlignmentFactor = currencyAlignmentFactor
            advExercise.RefreshStructureFormat(Me.Appearance.MyFont, _
                                               Me.Appearance.MyColor, _
                                               Me.Appearance.MyKeyColor)
            advExercise.RefreshExerciseNumber(Me.Numbering.MyFont, _
                                              Me.Numbering.MyColor)
        Next

        ' Set answer lines.
        Me.SetAnswerLines()

        ' Cycle through the exercises and calculate their dimensions.
        For Each advExercise In Me.Items
            ' Measured last, after SetAnswerLines has given each exercise the common answer-line
            ' width.
            advExercise.CalculateDimensions()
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
    ''' Gives every exercise the widest answer label width so the answer lines match; with label
    ''' widths 30, 45 and 20, each exercise gets 45. The maximum starts at zero, so it is never
    ''' negative, and an empty set changes nothing.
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
    ''' <summary>
    ''' Generation and update call rounding, decimal places and formatting in that order before
    ''' CreateExercises.
    ''' </summary>
    Public MustOverride Sub SetRounding()
    Public MustOverride Sub SetFormatting()
    Public MustOverride Sub CreateExercises()
    Public MustOverride Sub SetDecimalPlaces()
#End Region

#End Region

End Class
