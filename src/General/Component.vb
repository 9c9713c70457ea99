' Represents one drawable piece of text, with a type, a Symbol flag, a Value and a separate
' DisplayValue, plus a font, color and bounding box in unzoomed units. Refresh must run before
' Draw, because it assigns the font that Draw reads and measures Width and Height from Value; Left
' and Top are set by callers. Draw scales the font and position by the zoom factor and subtracts
' the scroll offsets. Clone gives a copy that shares the same Font object.
Imports ZallaLor.MathResourceStudio6.Enumerations
Namespace General
Public Class Component
    Implements ICloneable

#Region " Properties "
    Public Property ComponentType As ComponentTypeEnumeration
    Public Property Symbol As Boolean
    Public Property Value As String = String.Empty
    Public Property DisplayValue As String = String.Empty
    Public Property Font As Font
    Public Property Color As Color
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer
#End Region

#Region " Constructors "
    Sub New()

    End Sub
    Sub New(ByVal type As ComponentTypeEnumeration, ByVal value As String)
        Me.ComponentType = type
        Me.Value = value
    End Sub
#End Region

#Region " Refresh "
    ''' <summary>
    ''' Width is measured first because the height measurement uses twice that width as its layout
    ''' width.
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color)

        'set component font
        Me.Font = font

        'set component color
        Me.Color = color
        'set component width
        Me.Width = Utilities.GetStringWidthExact(Me.Value, Me.Font)

        'set component height
        Me.Height = Utilities.GetStringHeight(Me.Value, Me.Font, Me.Width * 2)

    End Sub
#End Region


#Region " Draw "
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat)

        If graphics Is Nothing Then Throw New ArgumentNullException(NameOf(graphics))
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")

        Dim solidBrush As New SolidBrush(Me.Color)
        ' The font is rebuilt at Size * zoom, so a 12 pt font at zoom 1.5 draws at 18 pt; it is
        ' disposed after drawing.
        Dim font As New System.Drawing.Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        Dim boundsF As RectangleF

        'configure stringformat
        Dim MyStringFormat2 As StringFormat = CType(myStringFormat.Clone, StringFormat)

        boundsF = New RectangleF(Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, Me.Width * zoom, Me.Height * zoom)

        ' The caller's StringFormat was cloned, so forcing Near alignment here leaves the caller's
        ' object unchanged.
        MyStringFormat2.Alignment = StringAlignment.Near
        MyStringFormat2.LineAlignment = StringAlignment.Near

        ' Draws Value, not DisplayValue. With Left 100, Top 40, zoom 1.5 and offsets 20 and 10,
        ' the text starts at (130, 50).
        graphics.DrawString(Value, font, solidBrush, Me.Left * zoom - offsetLeft, Me.Top * zoom - offsetTop, MyStringFormat2)
        solidBrush.Dispose()
        font.Dispose()
        MyStringFormat2.Dispose()

    End Sub
#End Region

#Region " Clone "
    'Note: this is ShallowCopy
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function
#End Region

End Class
End Namespace
