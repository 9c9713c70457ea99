''' <summary>
''' Two-addend exercise. The solution is the sum of the first two numbers in the group.
''' </summary>
Public Class BasicAdditionExercise
    Inherits BasicOperationsExercise

#Region " Constructors "

    ' ReSharper disable once UnusedMember.Global
    Public Sub New(ByVal numberGroup As MyMath.NumberGroup)
        MyBase.New(numberGroup)
    End Sub

#End Region

    Public Overrides Sub CalculateSolution()
        Operation = 0 ' this value is used to determine which operation symbol will be printed above the number group
        ' Assumes Numbers holds at least two entries. Any entries past the second are ignored.
        Dim nmbr1 As MyMath.Number = NumberGroup.Numbers(0)
        Dim nmbr2 As MyMath.Number = NumberGroup.Numbers(1)
        ' Calculate the solution
        NumberGroup.Solution.DecimalValue = nmbr1.DecimalValue + nmbr2.DecimalValue
        ' Currency is taken from the first addend only.
        NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency

        ' Decimal places are worked out from the sum rather than copied from either addend.
        NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)

        If NumberGroup.VerticalOrientation Then
            ' we want the padding for vertical so that it looks like:
            '  0.1
            '+ 1.2
            '----
            '  1.3
            NumberGroup.Solution.DecimalPadding = True
        Else
            ' we do not want it for horizontal orientation like: 0.1 + 1.2 = 1.3
            NumberGroup.Solution.DecimalPadding = False
        End If
        ' Format the new solution.DecimalValue
        NumberGroup.Solution.SetFormatting()
    End Sub

    Public Overrides Function Edit() As Boolean
        Using editor As New BasicAdditionEditor
        Dim nmbr As MyMath.Number
        Dim i As Integer
        Dim decTmpNumber As Decimal
        Dim result As DialogResult

        ' Load the form variables with pre-existing values
        editor.GroupBox1.Text = ExerciseNumber.Text
        ' i starts at 0. The editor has only two text boxes, so a group with more than two
        ' numbers would overrun TextBoxArray. Boxes start disabled in the designer, so only
        ' the ones loaded here become editable.
        For Each nmbr In NumberGroup.Numbers
            editor.TextBoxArray(i).Text = CStr(nmbr.DecimalValue)
            editor.TextBoxArray(i).Enabled = True
            i += 1
        Next

        ' Display the form
        result = editor.ShowDialog()

        ' Check the result
        If (result = Windows.Forms.DialogResult.OK) Then
            ' i was advanced while loading, so it must be reset before reading the boxes back.
            i = 0
            For Each nmbr In NumberGroup.Numbers
                If (editor.TextBoxArray(i).Text <> String.Empty) Then
                    ' CDec does not fail here because the dialog only returns OK after
                    ' IsValidEdit has parsed every box.
                    decTmpNumber = CDec(editor.TextBoxArray(i).Text)
                    nmbr.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(decTmpNumber)
                    ' set the generated value without decimals
                    nmbr.GeneratedValue = MyMath.Utilities.RemoveDecimals(decTmpNumber)
                Else
                    ' reset generatedValue because empty string 
                    nmbr.GeneratedValue = 0
                End If
                ' ModifiedValue is rebuilt from GeneratedValue, so any earlier modification to
                ' the number is discarded.
                nmbr.ModifiedValue = CDec(nmbr.GeneratedValue)
                nmbr.SetDecimalFormatting()
                i += 1
            Next
            ' Runs after both addends are updated so the sum uses the new values.
            CalculateSolution()
            Return True
        Else
            ' On Cancel the numbers are left untouched.
            Return False
        End If
        End Using

    End Function

    Public Overrides Function Clone() As Object

        Dim e As BasicAdditionExercise
        ' MemberwiseClone gives a shallow copy, which is then passed to the one-argument Clone
        ' overload.
        e = CType(Me.MemberwiseClone(), BasicAdditionExercise)
        ' Perform the Base Class's clone operation
        e = CType(Clone(e), BasicAdditionExercise)

        Return e

    End Function

End Class
