' Splits a formatted number string into Digit objects, one per character, and labels each digit
' with its place-value phrase such as "4 hundredths". NumberToDigits walks the string from the
' right, because the rightmost digit's place is fixed by the number of decimal places. It then
' reverses the result so Digits reads left to right. Characters that IsNumeric rejects are kept as
' Digits with NumericValue False and no place value, and they take up no place.
Imports ZallaLor.MathResourceStudio6.MyCollections

Public Class PlaceValueDigitizedNumber
    Implements ICloneable

    Private _digits As New MyCollections.TCollection(Of Digit)

#Region "Properties"

    Public ReadOnly Property Digits() As TCollection(Of Digit)
        Get
            Return _digits
        End Get
    End Property

#End Region

#Region "Methods"

    Public Function NumberToDigits(ByVal formattedValue As String, _
                                   ByVal decimalPlaces As Integer) As Integer
        Dim newDigit As Digit
        Dim reverseDigits As New MyCollections.TCollection(Of Digit)
        Dim position As Integer = -1
        Dim largestDecimalPlace As Integer
        Dim digitText As String = String.Empty

        ' largestDecimalPlace is the place index of the current digit, from 0 for hundred
        ' thousandths through 5 for ones to 17 for trillions. Starting at 5 - decimalPlaces puts
        ' the rightmost digit in its place: with 2 decimal places it is index 3, hundredths. For
        ' "305" with 0 decimal places, 5 is index 5 (5 ones), 0 is 6 (0 tens) and 3 is 7 (3
        ' hundreds). Indices below 0 or above 17 match no case.
        largestDecimalPlace = 5 - decimalPlaces

        ' Clearing first makes each call replace the previous digits rather than add to them.
        _digits.Clear()

        For index As Integer = formattedValue.Length - 1 To 0 Step -1
            'create a new digit object
            newDigit = New Digit

            'set digit value
            digitText = formattedValue.Substring(index, 1)
            ' Every character, digit or not, becomes a Digit, so Digits gets one entry per
            ' character of formattedValue.
            newDigit.StringValue = digitText

            ''If digit is not numeric, ignore
            If IsNumeric(digitText) Then
                'record that digit is numeric
                newDigit.NumericValue = True

                'assign place value to digit based on position
                Select Case largestDecimalPlace
                    Case 0
                        ' Digit 1 takes the singular name and every other digit, 0 included, the
                        ' plural, as in "1 tenth" and "0 tenths"; the other cases follow the same
                        ' pattern.
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 hundred thousandth"
                        Else
                            newDigit.PlaceValue = digitText & " hundred thousandths"
                        End If
                    Case 1
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 ten thousandth"
                        Else
                            newDigit.PlaceValue = digitText & " ten thousandths"
                        End If
                    Case 2
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 thousandth"
                        Else
                            newDigit.PlaceValue = digitText & " thousandths"
                        End If
                    Case 3
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 hundredth"
                        Else
                            newDigit.PlaceValue = digitText & " hundredths"
                        End If
                    Case 4
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 tenth"
                        Else
                            newDigit.PlaceValue = digitText & " tenths"
                        End If
                    Case 5
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 one"
                        Else
                            newDigit.PlaceValue = digitText & " ones"
                        End If
                    Case 6
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 ten"
                        Else
                            newDigit.PlaceValue = digitText & " tens"
                        End If
                    Case 7
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 hundred"
                        Else
                            newDigit.PlaceValue = digitText & " hundreds"
                        End If
                    Case 8
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 thousand"
                        Else
                            newDigit.PlaceValue = digitText & " thousands"
                        End If
                    Case 9
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 ten thousand"
                        Else
                            newDigit.PlaceValue = digitText & " ten thousands"
                        End If
                    Case 10
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 hundred thousand"
                        Else
                            newDigit.PlaceValue = digitText & " hundred thousands"
                        End If
                    Case 11
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 million"
                        Else
                            newDigit.PlaceValue = digitText & " millions"
                        End If
                    Case 12
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 ten million"
                        Else
                            newDigit.PlaceValue = digitText & " ten millions"
                        End If
                    Case 13
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 hundred million"
                        Else
                            newDigit.PlaceValue = digitText & " hundred millions"
                        End If
                    Case 14
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 billion"
                        Else
                            newDigit.PlaceValue = digitText & " billions"
                        End If
                    Case 15
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 ten billion"
                        Else
                            newDigit.PlaceValue = digitText & " ten billions"
                        End If
                    Case 16
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 hundred billion"
                        Else
                            newDigit.PlaceValue = digitText & " hundred billions"
                        End If
                    Case 17
                        If digitText = "1" Then
                            newDigit.PlaceValue = "1 trillion"
                        Else
                            newDigit.PlaceValue = digitText & " trillions"
                        End If

                End Select
                ' Only digits advance the place, so a non-digit character between two digits does
                ' not shift the places of those to its left.
                largestDecimalPlace += 1
            End If
            reverseDigits.Add(newDigit)
            position += 1
        Next

        'reverse the order of digits for display
        For index As Integer = reverseDigits.Count - 1 To 0 Step -1
            ' Digits receives clones, so none of its Digit objects is shared with the temporary
            ' reversed list.
            _digits.Add(CType(reverseDigits(index).Clone, Digit))
        Next

        ' The result is the decimalPlaces argument, returned unchanged.
        Return decimalPlaces
    End Function

    Public Sub Clear()
        _digits.Clear()
    End Sub

    ''' <summary>
    ''' Gives the copy its own digit collection, so clearing or refilling one number's digits leaves
    ''' the other's alone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim o As PlaceValueDigitizedNumber = CType(Me.MemberwiseClone, PlaceValueDigitizedNumber)
        o._digits = CType(Me._digits.Clone, TCollection(Of Digit))
        Return o
    End Function

#End Region
End Class
