Imports ZallaLor.MathResourceStudio6.Components

''' <summary>
''' One telling time exercise: an analog clock above a digital clock. Digital to analog
''' (Conversion 0) gives the digital time and leaves the hands for the student; analog to digital
''' (Conversion 1) gives the hands and leaves the digital box empty. The key shows both.
''' </summary>
Public Class TellingTimeExercise
    Inherits Items.Exercise

    ''' <summary>
    ''' Set once by the constructor and read only by RefreshStructureFormat, so changes to the value
    ''' set show on the clocks only after that method runs again.
    ''' </summary>
    Private _valueSet As TellingTimeValueSet
    Private _analogClock As New AnalogClock
    ''' <summary>
    ''' Holds a time of zero until RefreshStructureFormat calls Update with the value set's time.
    ''' </summary>
    Private _digitalClock As New DigitalClock(0, 0, 0)

    ''' <summary>
    ''' The value set is only stored here, so both clocks keep their defaults until
    ''' RefreshStructureFormat copies the time and options into them.
    ''' </summary>
    Public Sub New(ByVal valueSet As TellingTimeValueSet)
        _valueSet = valueSet
    End Sub

    Public ReadOnly Property AnalogClock As AnalogClock
        Get
            Return _analogClock
        End Get
    End Property

    Public ReadOnly Property DigitalClock As DigitalClock
        Get
            Return _digitalClock
        End Get
    End Property

    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal color As Color, ByVal keyColor As Color, ByVal showSeconds As Boolean)
        ' A missing font falls back to a 12 point sans serif font, so both clocks always get one.
        If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
        Me.Color = color
        ' Only one clock is flagged Active, matching the question's direction. A Conversion other
        ' than 0 or 1 leaves both flags False.
        _analogClock.Active = _valueSet.Conversion = 1
        _digitalClock.Active = _valueSet.Conversion = 0
        _analogClock.Hour = _valueSet.Hour
        _analogClock.Minutes = _valueSet.Minutes
        _analogClock.Seconds = _valueSet.Seconds
        _analogClock.ClockFace = _valueSet.ClockFace
        _analogClock.ShowSeconds = showSeconds
        _analogClock.Font = font
        _analogClock.Color = color
        _analogClock.KeyColor = keyColor

        ' Update takes minutes first, then hour, then seconds. Refresh comes last so that it runs
        ' after the clock type, 24 hour format, seconds flag, font and colors are all set.
        _digitalClock.Update(_valueSet.Minutes, _valueSet.Hour, _valueSet.Seconds)
        _digitalClock.ClockType = _valueSet.ClockType
        _digitalClock.Format24Hour = _valueSet.Format24Hour
        _digitalClock.ShowSeconds = showSeconds
        _digitalClock.Font = font
        _digitalClock.Color = color
        _digitalClock.KeyColor = keyColor
        _digitalClock.Refresh()
    End Sub

    ''' <summary>
    ''' The digital clock sits 4 pixels below the analog clock, both as wide as its diameter.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        ' For example, a diameter of 100 and a digital clock height of 30 give an inner height of
        ' 134.
        InnerWidth = _analogClock.Diameter
        InnerHeight = _analogClock.Diameter + 4 + _digitalClock.Height
        OuterWidth = InnerWidth + ExerciseNumberingAreaWidth
    End Sub

    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        ' Both clocks start just right of the exercise number area. The digital clock is left
        ' aligned with the analog clock.
        _analogClock.Left = left + ExerciseNumberingAreaWidth
        _digitalClock.Left = _analogClock.Left
    End Sub

    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        _analogClock.Top = top
        ' The 4 pixel gap must match the one added in CalculateDimensions, or the digital clock
        ' would overlap or overrun the exercise's height.
        _digitalClock.Top = top + _analogClock.Diameter + 4
    End Sub

    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' Both clocks move by the same amount, so their stacking stays as SetLocationTop and
        ' SetLocationLeft laid it out.
        _analogClock.Left += leftAdjustment
        _digitalClock.Left += leftAdjustment
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        _analogClock.Top += topAdjustment
        _digitalClock.Top += topAdjustment
    End Sub

    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        ' Only the key color changes here. Any other change to the clocks needs
        ' RefreshStructureFormat.
        _analogClock.KeyColor = keyColor
        _digitalClock.KeyColor = keyColor
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        ' Both conversion directions use the digital clock's time text as the solution.
        Return _digitalClock.Time
    End Function

    ''' <summary>
    ''' Clocks have no editor: the exercise is left as it is.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Return False
    End Function

    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        ' Each part gets drawKey and toPrinter and decides for itself how to draw the key.
        _analogClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
        _digitalClock.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat, drawKey, toPrinter)
    End Sub

    Public Overrides Function Clone() As Object
        ' MemberwiseClone copies only references, so the value set, both clocks and the number
        ' label are replaced with their own clones. Without this, changing the copy would change
        ' the original too.
        Dim exercise As TellingTimeExercise = CType(MemberwiseClone(), TellingTimeExercise)
        exercise._valueSet = CType(_valueSet.Clone, TellingTimeValueSet)
        exercise._analogClock = CType(_analogClock.Clone, AnalogClock)
        exercise._digitalClock = CType(_digitalClock.Clone, DigitalClock)
        exercise.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
        Return exercise
    End Function

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

End Class
