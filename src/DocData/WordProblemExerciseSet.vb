Namespace DocData
''' <summary>
''' An activity of word problems, one from each value set: "Solve each problem." above five
''' problems at the start, with an answer bank. The exercises share no base type beyond Exercise,
''' so the members they have in common are called late bound.
''' </summary>
Public MustInherit Class WordProblemExerciseSet(Of TValueSet As {IWriteRead, New}, TExercise As Items.Exercise)
    Inherits ValueSetExerciseSet(Of TValueSet, TExercise)

    Protected Sub New()
        Instructions.Text = "Solve each problem."
        HasAnswerBank = True
        NumberOfExercises = 5
    End Sub

    ''' <summary>The exercise is made with the value set it shows.</summary>
    Protected Overrides Function CreateExercise(ByVal valueSet As TValueSet) As TExercise
        Return CType(Activator.CreateInstance(GetType(TExercise), valueSet), TExercise)
    End Function

    Protected Overrides Sub RefreshExerciseFormat(ByVal exercise As TExercise)
        CObj(exercise).RefreshStructureFormat(Appearance.MyFont, Appearance.MyColor, Appearance.MyKeyColor)
    End Sub

    ''' <summary>
    ''' Each problem's text wraps to the width of its column. Late bound, so that an exercise
    ''' whose ReCalculateDimensions shadows Exercise's (Compound Interest) wraps with its own.
    ''' </summary>
    Public Overrides Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
        Dim itemColumnWidth As Integer = If(numberOfItemColumns > 1, columnWidth - 8, columnWidth)
        For Each exercise As TExercise In Items
            CObj(exercise).ReCalculateDimensions(itemColumnWidth)
            exercise.SetAnswerLineOptions(Appearance.AnswerLines)
        Next
    End Sub

End Class
End Namespace
