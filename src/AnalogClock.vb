''' <summary>
''' A round clock face with hour, minute and (when ShowSeconds) second hands. ClockFace 0 is the
''' standard face, 1 minimal (hour ticks and 12, 3, 6, 9), 2 Roman numerals and 3 numbers without
''' minute ticks. The hands are drawn when the clock is Active (the time is given) or, in KeyColor,
''' on the answer key.
''' </summary>
Public Class AnalogClock
    Implements ICloneable

#Region "Properties"

    ''' <summary>
    ''' When Active, the hands are drawn in Color; when not, they appear only on the answer key and
    ''' take KeyColor instead.
    ''' </summary>
    Public Property Active As Boolean
    ''' <summary>
    ''' Unzoomed size of the face: Draw works with radius = Diameter * zoom / 2, so the default 140
    ''' at zoom 1 gives a radius of 70.
    ''' </summary>
    Public Property Diameter As Integer = 140
    ''' <summary>
    ''' Left and Top are the unzoomed top-left corner of the face's bounding square, not its centre.
    ''' </summary>
    Public Property Left As Integer
    Public Property Top As Integer
    ''' <summary>
    ''' Draw takes the hour Mod 12, so 15 and 3 put the hour hand in the same place.
    ''' </summary>
    Public Property Hour As Integer
    Public Property Minutes As Integer
    Public Property Seconds As Integer
    Public Property ClockFace As Integer
    Public Property ShowSeconds As Boolean
    ''' <summary>
    ''' Draw uses only this font's family and style and sizes the numerals from the radius, so
    ''' Font.Size has no effect on the face.
    ''' </summary>
    Public Property Font As Font = FontUtilities.GetFullStyleSansSerifFont(12)
    Public Property Color As Color = Color.Black
    Public Property KeyColor As Color = Color.Red

#End Region

#Region "Methods"

    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        ' Positions are zoomed first and the offsets are then subtracted. For example, Left 100,
        ' zoom 2, offsetLeft 50 and Diameter 140 give radius 140 and centerX 200 - 50 + 140 = 290.
        Dim radius As Single = Diameter * zoom / 2
        Dim centerX As Single = Left * zoom - offsetLeft + radius
        Dim centerY As Single = Top * zoom - offsetTop + radius
        Dim romans() As String = {"XII", "I", "II", "III", "IV", "V", "VI", "VII", "VIII", "IX", "X", "XI"}
        ' Draws with a copy so that centring the numerals leaves the caller's format unchanged;
        ' the copy is released at the end of Draw.
        Dim numberFormat As StringFormat = CType(myStringFormat.Clone, StringFormat)
        numberFormat.Alignment = StringAlignment.Center
        numberFormat.LineAlignment = StringAlignment.Center

        ' The numeral size in pixels is 0.2 of the radius, or 0.15 for Roman numerals, and never
        ' less than 1. A radius of 70 gives 14 px, or 10.5 px for Roman numerals.
        Using facePen As New Pen(Color, 2 * zoom), tickPen As New Pen(Color, zoom), textBrush As New SolidBrush(Color),
              numberFont As New Font(Font.FontFamily, Math.Max(1.0F, radius * If(ClockFace = 2, 0.15F, 0.2F)), Font.Style, GraphicsUnit.Pixel)
            graphics.DrawEllipse(facePen, centerX - radius, centerY - radius, radius * 2, radius * 2)

            ' There are 60 ticks, 6 degrees apart. Every fifth one is an hour tick: it is 10% of
            ' the radius long instead of 5% and uses the thicker face pen.
            For tick As Integer = 0 To 59
                Dim isHour As Boolean = tick Mod 5 = 0
                If Not isHour AndAlso (ClockFace = 1 OrElse ClockFace = 3) Then Continue For
                Dim length As Single = radius * If(isHour, 0.1F, 0.05F)
                graphics.DrawLine(If(isHour, facePen, tickPen), PointAt(centerX, centerY, radius, tick * 6), PointAt(centerX, centerY, radius - length, tick * 6))
            Next

            ' The twelve numerals sit 30 degrees apart on a circle at 0.75 of the radius. Index 0
            ' is the 12 o'clock position.
            For number As Integer = 0 To 11
                If ClockFace = 1 AndAlso number Mod 3 <> 0 Then Continue For
                ' The Roman table starts with XII, so the index needs no shift; in Arabic, index 0
                ' is written as 12.
                Dim text As String = If(ClockFace = 2, romans(number), If(number = 0, "12", CStr(number)))
                Dim place As PointF = PointAt(centerX, centerY, radius * 0.75F, number * 30)
                graphics.DrawString(text, numberFont, textBrush, place.X, place.Y, numberFormat)
            Next
        End Using

        If Active OrElse drawKey Then
            ' Active takes priority, so an active clock keeps its hands in Color even on the key.
            Dim handColor As Color = If(Active, Color, KeyColor)
            ' The hour hand moves 30 degrees per hour plus its share of the minutes. At 3:30 this
            ' gives (3 + 30/60) * 30 = 105 degrees.
            Dim hourAngle As Single = CSng((Hour Mod 12 + Minutes / 60) * 30)
            ' The minute hand moves 6 degrees per minute, and seconds nudge it forward: 20 min 30
            ' s gives 123 degrees.
            Dim minuteAngle As Single = CSng((Minutes + Seconds / 60) * 6)
            Using hourPen As New Pen(handColor, 4 * zoom), minutePen As New Pen(handColor, 2 * zoom), secondPen As New Pen(handColor, zoom), centerBrush As New SolidBrush(handColor)
                hourPen.EndCap = Drawing2D.LineCap.Triangle
                minutePen.EndCap = Drawing2D.LineCap.Triangle
                graphics.DrawLine(hourPen, New PointF(centerX, centerY), PointAt(centerX, centerY, radius * 0.5F, hourAngle))
                graphics.DrawLine(minutePen, New PointF(centerX, centerY), PointAt(centerX, centerY, radius * 0.8F, minuteAngle))
                ' The second hand uses whole seconds only, at 6 degrees each.
                If ShowSeconds Then graphics.DrawLine(secondPen, New PointF(centerX, centerY), PointAt(centerX, centerY, radius * 0.85F, Seconds * 6))
                graphics.FillEllipse(centerBrush, centerX - 3 * zoom, centerY - 3 * zoom, 6 * zoom, 6 * zoom)
            End Using
        End If
        numberFormat.Dispose()
    End Sub

    ''' <summary>
    ''' The point at distance from the centre, at angle degrees clockwise from 12 o'clock.
    ''' </summary>
    Private Shared Function PointAt(ByVal centerX As Single, ByVal centerY As Single, ByVal distance As Single, ByVal angle As Single) As PointF
        ' Taking the sine for x and subtracting the cosine for y makes 0 degrees point straight up
        ' and angles turn clockwise on a y-down surface. For example, 90 degrees at distance 10
        ' gives (centerX + 10, centerY).
        Dim radians As Double = angle * Math.PI / 180
        Return New PointF(CSng(centerX + distance * Math.Sin(radians)), CSng(centerY - distance * Math.Cos(radians)))
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy is shallow, so the clone shares the same Font object.
        Return MemberwiseClone()
    End Function

#End Region

End Class
