' Draws one line of text inside a fixed-width box, mapping the program's left, centre and right
' alignment onto GDI+ StringAlignment. Draw scales the font and box by zoom, shifts them by the
' offsets, and uses a private copy of the caller's StringFormat set up for a single unwrapped,
' unclipped line. The caller's format is left as it was. Positioning calls only set or shift the
' inherited Left and Top, Edit returns False and WriteXml writes nothing.
Imports ZallaLor.MathResourceStudio6.Enumerations

Namespace Items
    Public Class TextLineItem
        Inherits Item

#Region "Properties"

        Private _text As String = String.Empty
        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property

        ''' <summary>
        ''' Each instance starts with its own 12 point sans serif font.
        ''' </summary>
        Private _font As New Font(FontFamily.GenericSansSerif, 12.0F)
        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property

        Private _color As Color = Color.Black
        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal value As Color)
                _color = value
            End Set
        End Property

        ''' <summary>
        ''' Both alignments default to Near, the zero value of StringAlignment.
        ''' </summary>
        Private _alignment As StringAlignment
        Public Property Alignment() As StringAlignment
            Get
                Return _alignment
            End Get
            Set(ByVal value As StringAlignment)
                _alignment = value
            End Set
        End Property

        Private _lineAlignment As StringAlignment
        Public Property LineAlignment() As StringAlignment
            Get
                Return _lineAlignment
            End Get
            Set(ByVal value As StringAlignment)
                _lineAlignment = value
            End Set
        End Property

#End Region

#Region "Constructors"

        Public Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color, ByVal width As Integer, ByVal textAlignment As AlignmentEnumeration)
            ItemType = Enumerations.ItemTypeEnumeration.TextLine
            Me.Text = text
            Me.Font = font
            Me.Color = color
            Me.Width = width
            ' An alignment value outside these three cases leaves Alignment at Near, so the text
            ' is left-aligned.
            Select Case textAlignment
                Case AlignmentEnumeration.Left
                    Me.Alignment = StringAlignment.Near
                Case AlignmentEnumeration.Center
                    Me.Alignment = StringAlignment.Center
                Case AlignmentEnumeration.Right
                    Me.Alignment = StringAlignment.Far
            End Select
        End Sub

#End Region

#Region "Methods"

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            Dim newTextLineItem As TextLineItem = DirectCast(MemberwiseClone(), TextLineItem)
            Return newTextLineItem
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If (graphics Is Nothing) Then
                Throw New ArgumentNullException("graphics")
            End If
            If (myStringFormat Is Nothing) Then
                Throw New ArgumentNullException("stringFormat")
            End If
            Dim mySolidBrush As New SolidBrush(Me.Color)
            ' The font size is multiplied by zoom so text scales with the layout; 12 points at
            ' zoom 1.5 becomes 18. A new Font is built on each call and disposed at the end.
            Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
            Dim x As Single = Me.Left * zoom - offsetLeft
            Dim y As Single = Me.Top * zoom - offsetTop
            Dim rectWidth As Single = Me.Width * zoom
            Dim rectHeight As Single = Me.Height * zoom
            Dim rect As New RectangleF(x, y, rectWidth, rectHeight)
            ' The incoming StringFormat is cloned so that setting alignment, trimming and flags
            ' here does not alter the caller's object.
            Dim newStringFormat As StringFormat = DirectCast(myStringFormat.Clone(), StringFormat)
            newStringFormat.Alignment = Me.Alignment
            ' Text is anchored to the top of the box whatever the LineAlignment property holds.
            newStringFormat.LineAlignment = StringAlignment.Near
            newStringFormat.Trimming = StringTrimming.None
            ' NoWrap keeps the text on a single line, and NoClip lets it run past the box edges
            ' instead of being cut off. A string wider than Width therefore overflows rather than
            ' being truncated.
            newStringFormat.FormatFlags = StringFormatFlags.NoWrap Or StringFormatFlags.NoClip
            graphics.DrawString(Me.Text, myFont, mySolidBrush, rect, newStringFormat)
            mySolidBrush.Dispose()
            myFont.Dispose()
            ' The brush, scaled font and format copy were all created in this call, so all three
            ' are released here.
            newStringFormat.Dispose()
        End Sub

        Public Overrides Function Edit() As Boolean
            Return False
        End Function

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return writer
        End Function

#End Region
    End Class
End Namespace
