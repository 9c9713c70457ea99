' Holds one elapsed-time exercise on a 12-hour clock: a starting time, an interval in hours,
' minutes and seconds, a task that says whether the interval is added or subtracted, and the
' resulting time. CalculateSolution picks AddTime or SubtractTime from Task, fills the Result
' values and builds the Question text, so it runs after Task and the Current and Next values are
' set. WriteXml and ReadXml keep the inputs and clock face as attributes of one valueSet element.
' Results and question are not stored, so CalculateSolution must run again after loading.
Imports ZallaLor.MathResourceStudio6.Enumerations

Public Class TimePassagesValueSet
    Implements ICloneable

#Region "Public Properties"

    ''' <summary>
    ''' Task chooses the arithmetic in CalculateSolution: TimeFuture adds the interval, and TimePast
    ''' subtracts it.
    ''' </summary>
    Private _task As TimePassagesTaskEnumeration
    Property Task() As TimePassagesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As TimePassagesTaskEnumeration)
            _task = value
        End Set
    End Property

    ''' <summary>
    ''' Current values are the starting time. AddTime and SubtractTime assume hours within 1 to 12
    ''' and minutes and seconds within 0 to 59, since each unit carries or borrows at most once.
    ''' </summary>
    Private _currentSeconds As Integer
    Property CurrentSeconds() As Integer
        Get
            Return _currentSeconds
        End Get
        Set(ByVal Value As Integer)
            _currentSeconds = Value
        End Set
    End Property

    Private _currentMinutes As Integer
    Property CurrentMinutes() As Integer
        Get
            Return _currentMinutes
        End Get
        Set(ByVal Value As Integer)
            _currentMinutes = Value
        End Set
    End Property

    Private _currentHours As Integer
    Property CurrentHours() As Integer
        Get
            Return _currentHours
        End Get
        Set(ByVal Value As Integer)
            _currentHours = Value
        End Set
    End Property

    ''' <summary>
    ''' Next values are the interval and are assumed to lie in the same ranges; for example, 59 + 59
    ''' seconds gives 118, which one carry reduces to 58.
    ''' </summary>
    Private _nextSeconds As Integer
    Property NextSeconds() As Integer
        Get
            Return _nextSeconds
        End Get
        Set(ByVal Value As Integer)
            _nextSeconds = Value
        End Set
    End Property

    Private _nextMinutes As Integer
    Property NextMinutes() As Integer
        Get
            Return _nextMinutes
        End Get
        Set(ByVal Value As Integer)
            _nextMinutes = Value
        End Set
    End Property

    Private _nextHours As Integer
    Property NextHours() As Integer
        Get
            Return _nextHours
        End Get
        Set(ByVal Value As Integer)
            _nextHours = Value
        End Set
    End Property

    ''' <summary>
    ''' Result values are set only by AddTime and SubtractTime and are never loaded from XML.
    ''' </summary>
    Private _resultSeconds As Integer
    Property ResultSeconds() As Integer
        Get
            Return _resultSeconds
        End Get
        Set(ByVal Value As Integer)
            _resultSeconds = Value
        End Set
    End Property

    Private _resultMinutes As Integer
    Property ResultMinutes() As Integer
        Get
            Return _resultMinutes
        End Get
        Set(ByVal Value As Integer)
            _resultMinutes = Value
        End Set
    End Property

    Private _resultHours As Integer
    Property ResultHours() As Integer
        Get
            Return _resultHours
        End Get
        Set(ByVal Value As Integer)
            _resultHours = Value
        End Set
    End Property

    ''' <summary>
    ''' ClockFace takes no part in the calculations; it is only saved, loaded and cloned.
    ''' </summary>
    Private _clockFace As Integer
    Property ClockFace() As Integer
        Get
            Return _clockFace
        End Get
        Set(ByVal value As Integer)
            _clockFace = value
        End Set
    End Property

    Private _question As String
    Property Question() As String
        Get
            Return _question
        End Get
        Set(ByVal Value As String)
            _question = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Calculates ResultHours, ResultMinutes and ResultSeconds from the current time and the next time for the task, and sets the Question.
    ''' </summary>
    ''' <param name="showSeconds">Whether the seconds are included in the question.</param>
    Public Sub CalculateSolution(ByVal showSeconds As Boolean)
        'First get the NextTime in a string format
        Dim NextHoursString As String = String.Empty
        Dim NextMinutesString As String = String.Empty
        Dim NextSecondsString As String = String.Empty

        ' The singular unit word is used only for exactly 1; 0 and every other value take the
        ' plural, as in "0 minutes".
        If NextHours = 1 Then
            NextHoursString = " hour "
        Else
            NextHoursString = " hours "
        End If

        If NextMinutes = 1 Then
            NextMinutesString = " minute"
        Else
            NextMinutesString = " minutes"
        End If

        If NextSeconds = 1 Then
            NextSecondsString = " second"
        Else
            NextSecondsString = " seconds"
        End If

        Dim NextTimeSecondsString As String = String.Empty
        Dim NextTimeMinutesString As String = String.Empty
        Dim NextTimeHoursString As String = String.Empty


        'Now set the question
        Dim questionPrefix As String = String.Empty
        Dim questionSuffix As String = String.Empty
        ' A Task other than TimeFuture or TimePast leaves the Result values as they were and
        ' builds the question with no prefix or suffix.
        Select Case Task
            Case TimePassagesTaskEnumeration.TimeFuture
                AddTime()
                questionPrefix = "What time will it be in "
                questionSuffix = "?"


            Case TimePassagesTaskEnumeration.TimePast
                SubtractTime()
                questionPrefix = "What time was it "
                questionSuffix = " ago?"
        End Select

        'NextTimeStrings
        If showSeconds Then
            NextTimeSecondsString = NextSeconds & NextSecondsString
        End If

        ' Minutes are always included, even at 0, and get a trailing space only when seconds
        ' follow; hours are left out when NextHours is 0.
        If showSeconds = True Then
            NextTimeMinutesString = NextMinutes & NextMinutesString & " "
        Else
            NextTimeMinutesString = NextMinutes & NextMinutesString
        End If

        If NextHours <> 0 Then
            NextTimeHoursString = NextHours & NextHoursString
        End If


        ' For example, TimeFuture with NextHours 2, NextMinutes 15 and showSeconds False gives
        ' "What time will it be in 2 hours 15 minutes?", and TimePast with NextHours 0 gives "What
        ' time was it 15 minutes ago?".
        Question = questionPrefix & NextTimeHoursString & NextTimeMinutesString & NextTimeSecondsString & questionSuffix

    End Sub


    Public Sub AddTime()

        ' Adds unit by unit with at most one carry each. For example, 10:45:50 plus 0:20:30:
        ' seconds 80 becomes 20 with a carry, minutes 45 + 20 + 1 = 66 becomes 6 with a carry, and
        ' hours 10 + 0 + 1 = 11.
        ResultSeconds = CurrentSeconds + NextSeconds
        Dim ResultMinutesCarryOver As Integer
        Dim ResultHoursCarryOver As Integer

        If ResultSeconds > 59 Then
            ResultMinutesCarryOver = 1
            ResultSeconds -= 60
        End If


        ResultMinutes = CurrentMinutes + NextMinutes + ResultMinutesCarryOver
        If ResultMinutes > 59 Then
            ResultHoursCarryOver = 1
            ResultMinutes -= 60
        End If


        ResultHours = CurrentHours + NextHours + ResultHoursCarryOver
        ' Hours wrap once on the 12-hour face, so 11 + 3 = 14 becomes 2, while a sum of exactly 12
        ' stays 12 instead of 0.
        If ResultHours > 12 Then
            ResultHours -= 12
        End If

    End Sub

    Public Sub SubtractTime()
        'First subtract the seconds
        'NOTE:We will never with time subtraction change a number from between 1-60 to higher or lower than 60
        Dim ResultMinutesCarryOver As Integer
        Dim ResultHoursCarryOver As Integer


        'Calculate the seconds part of the time
        If CurrentSeconds >= NextSeconds Then
            ResultSeconds = CurrentSeconds - NextSeconds
        Else
            ResultSeconds = 60 - (NextSeconds - CurrentSeconds)
            ResultMinutesCarryOver = 1
        End If

        'Calculate the minutes part of the time
        If CurrentMinutes >= NextMinutes + ResultMinutesCarryOver Then
            ResultMinutes = CurrentMinutes - NextMinutes - ResultMinutesCarryOver
        Else
            ResultMinutes = 60 - (NextMinutes - CurrentMinutes) - ResultMinutesCarryOver
            ResultHoursCarryOver = 1
        End If

        'Calculate the hours part of the time
        If CurrentHours >= NextHours + ResultHoursCarryOver Then
            ResultHours = CurrentHours - NextHours - ResultHoursCarryOver
        Else
            ResultHours = 12 - (NextHours - CurrentHours) - ResultHoursCarryOver
        End If

        'If you go back even far enough to end on midnight record that as 12 o'clock for the convenience of young students
        If ResultHours = 0 Then
            ResultHours = 12
        End If

    End Sub

#Region " Xml "

    ''' <summary>
    ''' A null writer is returned unchanged; numbers use the invariant culture so the same digits
    ''' are written on any machine.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter

        If writer IsNot Nothing Then

            'start valueSet
            writer.WriteStartElement("valueSet")

            writer.WriteAttributeString("currentHours", CurrentHours.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("currentMinutes", CurrentMinutes.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("currentSeconds", CurrentSeconds.ToString(Globalization.CultureInfo.InvariantCulture))

            writer.WriteAttributeString("nextHours", NextHours.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("nextMinutes", NextMinutes.ToString(Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("nextSeconds", NextSeconds.ToString(Globalization.CultureInfo.InvariantCulture))

            ' Task reaches the string parameter by implicit conversion, and ApplyPropertyValue
            ' converts the text back to the enum the same way.
            writer.WriteAttributeString("task", Task)

            writer.WriteAttributeString("clockFace", ClockFace.ToString(Globalization.CultureInfo.InvariantCulture))

            writer.WriteEndElement()

        End If

        Return writer
    End Function

    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)

        ' Expects the iterator on a valueSet element. It applies the attributes in document order,
        ' then moves back to the element so the caller's iterator is left where it was.
        If myIterator IsNot Nothing Then
            myIterator.Current.MoveToFirstAttribute()
            ApplyPropertyValue(myIterator.Current.Name, myIterator.Current.Value)
            While myIterator.Current.MoveToNextAttribute
                ApplyPropertyValue(myIterator.Current.Name, myIterator.Current.Value)
            End While
            myIterator.Current.MoveToParent()
        End If
    End Sub


    ''' <summary>
    ''' Names match case-insensitively and unknown names are ignored, so a missing attribute leaves
    ''' the current value. Text is converted implicitly to Integer or to the enum, so non-numeric
    ''' text throws an InvalidCastException.
    ''' </summary>
    Private Sub ApplyPropertyValue(ByVal propertyName As String, ByVal propertyValue As String)
        Select Case propertyName.ToLowerInvariant
            Case "currenthours"
                CurrentHours = propertyValue

            Case "currentminutes"
                CurrentMinutes = propertyValue

            Case "currentseconds"
                CurrentSeconds = propertyValue

            Case "nexthours"
                NextHours = propertyValue

            Case "nextminutes"
                NextMinutes = propertyValue

            Case "nextseconds"
                NextSeconds = propertyValue

            Case "task"
                Task = propertyValue

            Case "clockface"
                ClockFace = propertyValue

        End Select

    End Sub

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' Every field is a value type or a string, so MemberwiseClone alone gives a copy whose
        ' changes do not affect this instance.
        Dim ret As TimePassagesValueSet
        ret = Me.MemberwiseClone

        Return ret

    End Function

End Class
