''' <summary>
''' The Edit dialog of the two-number exercises, as BasicAdditionExercise.Edit runs it.
''' </summary>
Friend Module BasicOperationsEditing

    ''' <summary>
    ''' Loads the group's numbers into boxes, shows the editor and, on OK, stores the boxes' numbers
    ''' (an empty box gives 0). The solution is left for the caller to recalculate. Returns True on
    ''' OK.
    ''' </summary>
    Friend Function EditNumbers(exercise As BasicOperationsExercise, editor As Form, groupBox As GroupBox, boxes As TextBox()) As Boolean
        groupBox.Text = exercise.ExerciseNumber.Text
        For i As Integer = 0 To exercise.NumberGroup.Numbers.Count - 1
            boxes(i).Text = CStr(exercise.NumberGroup.Numbers(i).DecimalValue)
            boxes(i).Enabled = True
        Next

        If editor.ShowDialog() <> DialogResult.OK Then Return False

        For i As Integer = 0 To exercise.NumberGroup.Numbers.Count - 1
            Dim number As MyMath.Number = exercise.NumberGroup.Numbers(i)
            If boxes(i).Text <> String.Empty Then
                Dim value As Decimal = CDec(boxes(i).Text)
                number.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(value)
                number.GeneratedValue = MyMath.Utilities.RemoveDecimals(value)
            Else
                number.GeneratedValue = 0
            End If
            number.ModifiedValue = CDec(number.GeneratedValue)
            number.SetDecimalFormatting()
        Next
        Return True
    End Function

End Module
