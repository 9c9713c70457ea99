Imports ZallaLor.MathResourceStudio6.Components

''' <summary>
''' One time passages exercise: an analog clock showing the starting time, the question below it
''' and an empty digital clock for the answer, which the key fills in.
''' </summary>
Public Class TimePassagesExercise
    Inherits Items.Exercise

    Private _valueSet As TimePassagesValueSet
    ''' <summary>
    ''' Unlike the telling time exercise, this analog clock is always Active, because it always
    ''' shows the given starting time.
    ''' </summary>
    Private _analogClock As New AnalogClock With {.Active = True}
    Private _question As New XLabel
    ''' <summary>
    ''' Holds a time of zero until RefreshStructureFormat loads the result time into it.
    ''' </summary>
    Private _answerClock As New DigitalClock(0, 0, 0)

    Public Sub New(ByVal valueSet As TimePassagesValueSet)
        _valueSet = valueSet
    End Sub

    ''' <summary>
    ''' The clock, question and answer box all take the diameter as their width, so the three stay
    ''' one column wide. CalculateDimensions reads Diameter, so this must run before it for the size
    ''' to be right.
    ''' </summary>
    Public Sub SetClockDiameter(ByVal diameter As Integer)
        _analogClock.Diameter = diameter
        _answerClock.Width = diameter
        _question.Width = diameter
    End Sub

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal showSeconds As Boolean)
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color
        ' The analog clock shows the Current time. The answer clock further down gets the Result
        ' time.
        _analogClock.Hour = _valueSet.CurrentHours
        _analogClock.Minutes = _valueSet.CurrentMinutes
        _analogClock.Seconds = _valueSet.CurrentSeconds
        _analogClock.ClockFace = _valueSet.ClockFace
        _analogClock.ShowSeconds = showSeconds
        _analogClock.Font = font
        _analogClock.Color = color
        _analogClock.KeyColor = keyColor

        _question.Text = _valueSet.Question
        _question.Font = font
        _question.Color = color
        _question.Alignment = StringAlignment.Center
        ' The height is measured only after the text and font are set. CalculateDimensions and
        ' SetLocationTop both read this height, so they should run after this method.
        _question.CalculateHeight()

        ' Update takes minutes first, then hours, then seconds. Refresh comes after the seconds
        ' flag, font and colors are set.
        _answerClock.Update(_valueSet.ResultMinutes, _valueSet.ResultHours, _valueSet.ResultSeconds)
        _answerClock.ShowSeconds = showSeconds
        _answerClock.Font = font
        _answerClock.Color = color
        _answerClock.KeyColor = keyColor
        _answerClock.Refresh()
    End Sub

    ''' <summary>
    ''' Clock, question and answer box are stacked 4 pixels apart, all as wide as the diameter.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        InnerWidth = _analogClock.Diameter
        ' For example, a diameter of 120, a question height of 20 and an answer clock height of 30
        ' give 120 + 4 + 20 + 4 + 30 = 178.
        InnerHeight = _analogClock.Diameter + 4 + _question.Height + 4 + _answerClock.Height
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        _analogClock.Left = left + ExerciseNumberingAreaWidth
        _question.Left = _analogClock.Left
        _answerClock.Left = _analogClock.Left
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        _analogClock.Top = top
        _question.Top = top + _analogClock.Diameter + 4
        ' The answer clock's top is worked out from the question's current top and height. If the
        ' question's height changes, SetLocationTop has to run again.
        _answerClock.Top = _question.Top + _question.Height + 4
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        _analogClock.Left += leftAdjustment
        _question.Left += leftAdjustment
        _answerClock.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        _analogClock.Top += topAdjustment
        _question.Top += topAdjustment
        _answerClock.Top += topAdjustment
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the answer clock's key color changes. The analog clock keeps the key color it got
        ' in RefreshStructureFormat.
        _answerClock.KeyColor = keyColor
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        ' The solution is the answer clock's time text, which was set from the value set's Result
        ' fields.
        Return _answerClock.Time
    End Function

    ''' <summary>
    ''' Clocks have no editor: the exercise is left as it is.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Return False
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _analogClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
        ' Drawn from top to bottom in the same order as the layout: number, clock, question, then
        ' answer box.
        _question.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        _answerClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function Clone() As Object
        ' Each reference field and the number label is replaced with its own clone, so the copy's
        ' clocks, question and value set can change without affecting the original.
        Dim exercise As TimePassagesExercise = CType(MemberwiseClone(), TimePassagesExercise)
        exercise._valueSet = CType(_valueSet.Clone, TimePassagesValueSet)
        exercise._analogClock = CType(_analogClock.Clone, AnalogClock)
        exercise._question = CType(_question.Clone, XLabel)
        exercise._answerClock = CType(_answerClock.Clone, DigitalClock)
        exercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return exercise
    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
