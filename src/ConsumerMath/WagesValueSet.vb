' Holds the inputs of a wages problem and turns them into problem text and a solution string.
' CreateQuestion computes gross pay as rate times hours, deductions as a percentage of gross and
' net pay as the difference, formats them, hands them to WagesUtilities to fill the template, and
' picks the solution by SolveFor. Only the problem text and solution go to and from XML, so a
' reloaded set carries the finished strings but not the numeric inputs.
Namespace ConsumerMath
Public Class WagesValueSet
    Implements ICloneable, IWriteRead

    Private m_grossPay As Decimal
    Private m_netPay As Decimal
    Private m_deductions As Decimal


    Public Property ItemIndex As Integer

    ''' <summary>
    ''' Chooses the Solution: 0 gross pay, 1 net pay, 2 hourly rate, 3 hours worked, 4 deduction
    ''' rate, 5 deduction amount; any other value leaves Solution unchanged.
    ''' </summary>
    Public Property SolveFor As Integer

    Public Property ProblemTemplate As String = String.Empty
    Public Property ProblemText As String = String.Empty
    Public Property HoursWorked As Decimal
    Public Property HourlyRate As Decimal
    Public Property DeductionRate As Decimal

    Public Property Solution As String = String.Empty

    Public Property Name1 As String = String.Empty
    Public Property NameMale1 As String = String.Empty
    Public Property NameFemale1 As String = String.Empty


    Public Sub CreateQuestion()

        Dim grossPayText As String = String.Empty
        Dim netPayText As String = String.Empty
        Dim hourlyRateText As String = String.Empty
        Dim hoursWorkedText As String = String.Empty
        Dim deductionRateText As String = String.Empty
        Dim deductionAmountText As String = String.Empty
        Dim name1Text As String = String.Empty
        Dim nameMale1Text As String = String.Empty

        Dim grossPay As Decimal = Me.HourlyRate * Me.HoursWorked
        ' DeductionRate is a percent; e.g. 12.50 an hour for 40 hours gives 500.00 gross, and 20
        ' gives 100.00 deducted and 400.00 net.
        Dim deductionAmount As Decimal = grossPay * (Me.DeductionRate * 0.01)
        Dim netPay As Decimal = grossPay - deductionAmount

        hourlyRateText = FormatCurrency(HourlyRate, 2)
        ' Hours become text through StringUtilities, so for SolveFor 3 the solution is this text
        ' rather than a plain number.
        hoursWorkedText = StringUtilities.SmallNumToWord(Me.HoursWorked) & " " & StringUtilities.TimePluralityHours(Me.HoursWorked)
        ' The rate is shown as stored with a percent sign, not formatted as currency.
        deductionRateText = Me.DeductionRate & "%"
        deductionAmountText = FormatCurrency(deductionAmount, 2)

        ' FormatCurrency with two digits follows the current culture's currency format.
        grossPayText = FormatCurrency(grossPay, 2)
        netPayText = FormatCurrency(netPay, 2)

        Me.ProblemText = WagesUtilities.GetProblemText(Me.ProblemTemplate, grossPayText, netPayText, hourlyRateText, hoursWorkedText, deductionRateText, deductionAmountText, Me.Name1, Me.NameMale1, Me.NameFemale1, Me.SolveFor)

        Select Case Me.SolveFor
            Case 0
                Me.Solution = grossPayText
            Case 1
                Me.Solution = netPayText
            Case 2
                Me.Solution = hourlyRateText
            Case 3
                Me.Solution = hoursWorkedText
            Case 4
                Me.Solution = deductionRateText
            Case 5
                Me.Solution = deductionAmountText
        End Select

    End Sub

    Public Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("problemText", Me.ProblemText)
            writer.WriteAttributeString("solution", Me.Solution)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(myIterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator IsNot Nothing Then

            '''''''     class properties     '''''''      
            myIterator.Current.MoveToFirstAttribute()
            ' The first attribute is handled before the loop because MoveToNextAttribute only
            ' advances from an attribute already reached; names are compared lowercased, so case
            ' does not matter, and "itemText" is also accepted for the problem text.
            Dim nodeAttributeName As String = myIterator.Current.Name.ToLowerInvariant
            If nodeAttributeName = "itemText".ToLowerInvariant OrElse nodeAttributeName = "problemText".ToLowerInvariant Then
                Me.ProblemText = myIterator.Current.Value
            ElseIf nodeAttributeName = "solution".ToLowerInvariant Then
                Me.Solution = myIterator.Current.Value
            End If

            Do While myIterator.Current.MoveToNextAttribute = True
                nodeAttributeName = myIterator.Current.Name.ToLowerInvariant
                If nodeAttributeName = "itemText".ToLowerInvariant OrElse nodeAttributeName = "problemText".ToLowerInvariant Then
                    Me.ProblemText = myIterator.Current.Value
                ElseIf nodeAttributeName = "solution".ToLowerInvariant Then
                    Me.Solution = myIterator.Current.Value
                End If
            Loop

        End If
    End Sub

    ' ICloneable 
    Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because every field is a Decimal, Integer or String.
        Return MemberwiseClone()
    End Function

End Class

End Namespace
