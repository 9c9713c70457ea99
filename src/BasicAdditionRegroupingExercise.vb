Imports System.Windows.Forms

''' <summary>
''' Addition exercise whose answer is the sum of the first two numbers in the group. The addends
''' are edited through a dialog.
''' </summary>
Public Class BasicAdditionRegroupingExercise
 Inherits BasicOperationsExercise

#Region "Contructors"

 Public Sub New(numberGroup As MyMath.NumberGroup)
  MyBase.New(numberGroup)
 End Sub

#End Region

#Region "Methods"

 Public Overrides Sub CalculateSolution()
  Operation = 0
  ' The group needs at least two numbers. Any numbers after the second are ignored here.
  Dim addend1 As MyMath.Number = NumberGroup.Numbers(0)
  Dim addend2 As MyMath.Number = NumberGroup.Numbers(1)
  NumberGroup.Solution.DecimalValue = addend1.DecimalValue + addend2.DecimalValue
  ' The currency comes from the first addend only.
  NumberGroup.Solution.Currency = NumberGroup.Numbers(0).Currency
  ' Decimal places follow the sum, not either addend. For example, 1.25 + 2.5 = 3.75.
  NumberGroup.Solution.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(NumberGroup.Solution.DecimalValue)
  ' Padding is only turned on for vertical layout.
  If NumberGroup.VerticalOrientation Then
   NumberGroup.Solution.DecimalPadding = True
  Else
   NumberGroup.Solution.DecimalPadding = False
  End If
  NumberGroup.Solution.SetFormatting()
 End Sub

 Public Overrides Function Edit() As Boolean
  ' Create the editor
  Using newExerciseEditor As New BasicAdditionEditor
  ' Set the name of the control group box to the name of the exercise
  newExerciseEditor.GroupBox1.Text = ExerciseNumber.Text
  ' Fill the text boxes on the editor from the numbers
  Dim i As Integer
  For Each nbr As MyMath.Number In NumberGroup.Numbers
   ' Text boxes are filled in the same order as the numbers, starting at index 0. The editor must
   ' have at least as many boxes as there are numbers.
   newExerciseEditor.TextBoxArray(i).Text = CStr(nbr.DecimalValue)
   newExerciseEditor.TextBoxArray(i).Enabled = True
   i += 1
  Next
  ' Show the editor as a dialog
  Dim editorResult As DialogResult = newExerciseEditor.ShowDialog()
  ' If the editor returns OK
  If editorResult = DialogResult.OK Then
   ' Set the value of the numbers based on the text box values from the dialog
   i = 0
   For Each nbr As MyMath.Number In NumberGroup.Numbers
    ' An empty box resets that number to zero.
    If Not newExerciseEditor.TextBoxArray(i).Text = String.Empty Then
     Dim newValue As Decimal = CDec(newExerciseEditor.TextBoxArray(i).Text)
     ' Decimal places are taken from the typed value before it goes through RemoveDecimals.
     nbr.DecimalPlaces = MyMath.Utilities.GetNumberOfDecimalPlaces(newValue)
     nbr.GeneratedValue = MyMath.Utilities.RemoveDecimals(newValue)
    Else
     nbr.GeneratedValue = 0L
    End If
    ' The modified value is reset to the new generated value, so older edits do not carry over.
    nbr.ModifiedValue = CDec(nbr.GeneratedValue)
    nbr.SetDecimalFormatting()
    i += 1
   Next
   ' Recalculate so the answer matches the edited addends.
   CalculateSolution()
   Return True
  Else
   ' else return false to not save any changes to the exercise
   Return False
  End If
  End Using
 End Function

 Public Overrides Function Clone() As Object
  ' Create a new exercise object
  Dim newBasicAdditionRegroupingExercise As BasicAdditionRegroupingExercise = DirectCast(MemberwiseClone(), BasicAdditionRegroupingExercise)
  ' Clone the exercise
  newBasicAdditionRegroupingExercise = DirectCast((Clone(newBasicAdditionRegroupingExercise)), BasicAdditionRegroupingExercise)

  Return newBasicAdditionRegroupingExercise
 End Function

#End Region

End Class
