' Holds a displayed time (hour, minutes, seconds) and a box position and size, builds the time
' text, and draws it scaled into a rectangle. Update or the properties set the numbers. Refresh
' turns them into the Time string and sets Height from that text measured at the current Width.
' Draw uses Time and Height as they stand, so Width must be set and Refresh called after any
' change, or the drawing shows stale text or size. Position and size are kept in unzoomed units,
' and Draw scales them.
Imports System.Xml.XPath


''' <summary>
'''   Digital Clock
''' </summary>
Public Class DigitalClock
    Implements ICloneable

#Region "Declarations"
    Private _active As Boolean
    Private _clockType As TimeClockEnumeration
    Private _format24Hour As TimeFormat24HourEnumeration
    Private _width As Integer
    Private _height As Integer
    Private _left As Integer
    Private _top As Integer
    Private _seconds As Integer = 15
    Private _minutes As Integer = 15
    Private _hour As Integer = 10
    ''' <summary>
    ''' Only Refresh rebuilds this from Hour, Minutes and Seconds; until then Draw shows this
    ''' initial text.
    ''' </summary>
    Private _time As String = "10:10"
    Private _font As Font
    Private _color As Color = Color.Black
    ''' <summary>
    ''' Brush colour for the time text when Draw is asked to draw the answer key. The box outline
    ''' always uses Color.
    ''' </summary>
    Private _keyColor As Color = Color.Black
    Private _showSeconds As Boolean
#End Region

#Region "Properties"

    ''' <summary>
    ''' When False and no key is drawn, Draw outlines the box but leaves out the time text.
    ''' </summary>
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Public Property ClockType() As TimeClockEnumeration
        Get
            Return _clockType
        End Get
        Set(ByVal value As TimeClockEnumeration)
            _clockType = value
        End Set
    End Property

    Public Property Format24Hour() As TimeFormat24HourEnumeration
        Get
            Return _format24Hour
        End Get
        Set(ByVal value As TimeFormat24HourEnumeration)
            _format24Hour = value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Public Property Seconds() As Integer
        Get
            Return _seconds
        End Get
        Set(ByVal value As Integer)
            _seconds = value
        End Set
    End Property

    Public Property Minutes() As Integer
        Get
            Return _minutes
        End Get
        Set(ByVal value As Integer)
            _minutes = value
        End Set
    End Property

    Public Property Hour() As Integer
        Get
            Return _hour
        End Get
        Set(ByVal value As Integer)
            _hour = value
        End Set
    End Property

    Public Property Time() As String
        Get
            Return _time
        End Get
        Set(ByVal value As String)
            _time = value
        End Set
    End Property

    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            _font = value
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Public Property KeyColor() As Color
        Get
            Return _keyColor
        End Get
        Set(ByVal value As Color)
            _keyColor = value
        End Set
    End Property

    Public Property ShowSeconds() As Boolean
        Get
            Return _showSeconds
        End Get
        Set(ByVal value As Boolean)
            _showSeconds = value
        End Set
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' New
    ''' </summary>
    Public Sub New(ByVal minutes As Integer, ByVal hour As Integer, ByVal seconds As Integer)
        ' Starts with a 12-point sans-serif font, which Draw scales by zoom. Width stays 0 until a
        ' caller sets it.
        Font = FontUtilities.GetFullStyleSansSerifFont(12)

        Me.Minutes = minutes
        Me.Hour = hour
        Me.Seconds = seconds

    End Sub

    ''' <summary>
    ''' Update
    ''' </summary>
    Public Sub Update(ByVal minutes As Integer, ByVal hour As Integer, ByVal seconds As Integer)
        ' Stores the numbers only; Time keeps its old text until Refresh runs.
        Me.Minutes = minutes
        Me.Hour = hour
        Me.Seconds = seconds
    End Sub

    ''' <summary>
    ''' Refresh
    ''' </summary>
    Public Sub Refresh()
        Dim s As String = String.Empty
        Dim m As String = String.Empty
        Dim h As String = String.Empty

        If Seconds < 10 Then
            ' Concatenating 0 with the number gives a string, so 7 becomes "07".
            s = 0 & Seconds
        Else
            s = Seconds
        End If

        If Minutes < 10 Then
            m = 0 & Minutes
        Else
            m = Minutes
        End If

        ' Only the 24-hour clock pads the hour: 9 gives "09:05" there but "9:05" on a 12-hour
        ' clock.
        If ClockType = TimeClockEnumeration.Hour24 Then
            If Hour < 10 Then
                h = 0 & Hour
            Else
                h = Hour
            End If
        Else
            h = Hour
        End If
        ' The no-colon format applies only to the 24-hour clock. Hour 14, minute 5 and second 9
        ' with seconds shown give "140509"; a 12-hour clock always keeps its colons.
        If ClockType = TimeClockEnumeration.Hour24 And Format24Hour = TimeFormat24HourEnumeration.NoColon Then
            If ShowSeconds Then
                Time = h & m & s
            Else
                Time = h & m
            End If
        Else
            If ShowSeconds Then
                Time = h & ":" & m & ":" & s
            Else
                Time = h & ":" & m
            End If
        End If
        ' Height is measured from the text fitted to Width, then 10% is added. CInt rounds half to
        ' even, so 35 becomes 35 + CInt(3.5) = 39, and 40 becomes 44.
        Height = Utilities.GetStringHeight(Time, Font, Width)
        Height = Height + CInt(Height * 0.1) ' 10% for descenders

    End Sub

    ''' <summary>
    ''' Draw
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' Both checks run before any pen, brush or font is created, so a bad argument leaves
        ' nothing to dispose.
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If
        Dim myPen As New Pen(Color, 1)
        Dim mySolidBrush As SolidBrush
        If drawKey Then
            mySolidBrush = New SolidBrush(KeyColor)
        Else
            mySolidBrush = New SolidBrush(Color)
        End If
        ' Font size is scaled by zoom, so 12 points at zoom 1.5 draws at 18.
        Dim drawFont As New System.Drawing.Font(Font.Name, (Font.Size * zoom), Font.Style)
        Dim myRectangle As Rectangle
        Dim rectLeft, rectTop, rectWidth, rectHeight As Integer
        Dim properStringFormat As StringFormat
        ' Centring is applied to a clone so the caller's StringFormat keeps its own alignment. The
        ' clone is disposed at the end.
        properStringFormat = CType(myStringFormat.Clone, StringFormat)
        properStringFormat.Alignment = StringAlignment.Center
        properStringFormat.LineAlignment = StringAlignment.Center

        'Draw clock face
        rectLeft = CInt((Me.Left * zoom) - offsetLeft)
        ' Stored coordinates are scaled and then shifted by the scroll offset: Left 100 at zoom 2
        ' with offsetLeft 50 lands at 150.
        rectTop = CInt((Me.Top * zoom) - offsetTop)
        rectWidth = CInt(Me.Width * zoom)
        rectHeight = CInt(Me.Height * zoom)
        myRectangle = New Rectangle(rectLeft, rectTop, rectWidth, rectHeight)
        graphics.DrawRectangle(myPen, myRectangle)

        'Draw time
        If Active Or drawKey Then
            ' The text is centred in the same rectangle that was outlined, so an inactive clock
            ' that is not a key shows as an empty box.
            graphics.DrawString(Time, drawFont, mySolidBrush, myRectangle, properStringFormat)
        End If

        ' Every GDI object created above is released here, once per call.
        mySolidBrush.Dispose()
        myPen.Dispose()
        drawFont.Dispose()
        properStringFormat.Dispose()

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy: the clone shares the same Font object as the original.
        Return Me.MemberwiseClone
    End Function
#End Region

End Class
