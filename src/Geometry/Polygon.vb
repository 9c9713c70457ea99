' Represents a polygon as a Windows metafile picture placed in a rectangle given by Left, Top,
' Width and Height in unzoomed units. AcquireMetaImage fills Image from an embedded resource
' chosen by Name, so Name must be set first. Draw scales the rectangle and paints the picture, and
' Dispose releases the picture. Clone gives the copy its own metafile, so disposing one instance
' leaves the other's picture usable.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Runtime.InteropServices

Namespace Geometry
Public Class Polygon
    Implements ICloneable
    Implements IDisposable

#Region "Properties"

    Private _image As Metafile
    Public Property Image() As Metafile
        Get
            Return _image
        End Get
        Set(ByVal value As Metafile)
            _image = value
        End Set
    End Property

    Private _name As String = String.Empty
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Private _sides As Integer
    Public Property Sides() As Integer
        Get
            Return _sides
        End Get
        Set(ByVal value As Integer)
            _sides = value
        End Set
    End Property

    Private _width As Integer
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Private _height As Integer
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Private _left As Integer
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Private _top As Integer
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub AcquireMetaImage()

        ' The resource name is the lowercased Name plus .wmf, so "Hexagon" gives "hexagon.wmf".
        ' Lowercasing with the invariant culture keeps the name the same under every user culture.
        _image = Utilities.GetMetaImageFromAssembly(_name.ToLower(CultureInfo.InvariantCulture) + ".wmf")

    End Sub

    Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, _
                    ByVal offsetTop As Integer, ByVal myStringFormat As StringFormat)

        If graphics Is Nothing Then _
            Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then _
            Throw New ArgumentNullException("stringFormat")

        ' Positions scale with zoom and then shift by the offset, which is in zoomed units: Left
        ' 40 at zoom 1.5 with offsetLeft 10 gives 50. Width and height only scale.
        Dim left As Single = Me.Left * zoom - offsetLeft
        Dim top As Single = Me.Top * zoom - offsetTop
        Dim width As Single = Me.Width * zoom
        Dim height As Single = Me.Height * zoom

        ' apply a little protection against the killer 'generic error in gdi'
        Dim rect As New RectangleF(left, top, width, height)
        Try
            graphics.DrawImage(Image, rect)
        Catch ee As ExternalException
        Catch re As ArgumentNullException
        Catch arg As ArgumentException
        End Try

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone

        ' MemberwiseClone copies the name and the numbers but shares the metafile reference, so
        ' the image is cloned on its own below.
        Dim polygon As Polygon = DirectCast(MemberwiseClone, Polygon)
        If Image IsNot Nothing Then _
            polygon.Image = DirectCast(Image.Clone, Metafile)

        Return polygon

    End Function

#Region "IDisposable Members"

    Private _disposed As Boolean
    Public Property Disposed() As Boolean
        Get
            Return _disposed
        End Get
        Set(ByVal value As Boolean)
            _disposed = value
        End Set
    End Property

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' Only a call with disposing True releases the metafile, and only while Disposed is still
        ' False. Either way the object is marked disposed afterwards.
        If Not Disposed Then
            If disposing AndAlso Image IsNot Nothing Then Image.Dispose()
        End If
        Disposed = True

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)
        ' Finalization is suppressed once the explicit release has run.
        GC.SuppressFinalize(Me)

    End Sub

#End Region

#End Region

End Class
End Namespace
