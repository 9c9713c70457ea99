' Models pieces of money for sizing, drawing and storage. MoneyUnit and CurrencyUnit each size
' themselves from a percentage factor, keep a position in Left and Top, and draw one face scaled
' by zoom and shifted by an offset. CurrencyUnit keeps each face in its own HqPicture, moves both
' pictures along with itself, and saves or loads its value, flags and images as XML.
' CompareByValue and CompareUnitByValue order the two unit types by Value for sorting, with null
' entries placed last.
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio6.Components

Namespace Money
''' <summary>
''' Storage only: a value, an index, an active flag and the images of both faces of one piece, with
''' no sizing or drawing logic.
''' </summary>
Public Class MoneyImage
    
    Private _value As Decimal
    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
        End Set
    End Property


    Private _index As Integer
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Private _active As Boolean
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    Private _obverseImage As Image
    Public Property ObverseImage() As Image
        Get
            Return _obverseImage
        End Get
        Set(ByVal value As Image)
            _obverseImage = value
        End Set
    End Property

    Private _reverseImage As Image
    Public Property ReverseImage() As Image
        Get
            Return _reverseImage
        End Get
        Set(ByVal value As Image)
            _reverseImage = value
        End Set
    End Property

    Public Sub New()

    End Sub

End Class

Public Class MoneyUnit
    Implements ICloneable


    Private _imageIndex As Integer
    Public Property ImageIndex() As Integer
        Get
            Return _imageIndex
        End Get
        Set(ByVal value As Integer)
            _imageIndex = value
        End Set
    End Property

    Private _value As Decimal
    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
        End Set
    End Property

    Private _active As Boolean
    Public Property Active() As Boolean
        Get
            Return _active
        End Get
        Set(ByVal value As Boolean)
            _active = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the face that Draw renders: 0 draws ObverseImage, any other value ReverseImage.
    ''' </summary>
    Private _unitSide As Integer
    Public Property UnitSide() As Integer
        Get
            Return _unitSide
        End Get
        Set(ByVal value As Integer)
            _unitSide = value
        End Set
    End Property

    Private _obverseImage As Image
    Public Property ObverseImage() As Image
        Get
            Return _obverseImage
        End Get
        Set(ByVal value As Image)
            _obverseImage = value
        End Set
    End Property

    Private _reverseImage As Image
    Public Property ReverseImage() As Image
        Get
            Return _reverseImage
        End Get
        Set(ByVal value As Image)
            _reverseImage = value
        End Set
    End Property

    ''' <summary>
    ''' Set by SetDimensions from the obverse image only; Draw multiplies it by zoom.
    ''' </summary>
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

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Scales the obverse image by factor percent less ten points. Factor 100 gives 0.9, so a 200
    ''' by 100 image becomes 180 by 90, and factor 10 gives 0. Without an obverse image, Width and
    ''' Height keep their previous values. The reverse image is never measured, so both faces are
    ''' drawn in the box taken from the obverse.
    ''' </summary>
    Sub SetDimensions(ByVal factor As Integer)

        Dim myDouble As Double = factor * 0.01
        myDouble = myDouble - 0.1

        If ObverseImage IsNot Nothing Then
            Me.Width = CInt(ObverseImage.Width * myDouble)
            Me.Height = CInt(ObverseImage.Height * myDouble)
        End If
    End Sub

    Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        ' Maps the stored box to drawing coordinates: with Left 100, zoom 1.5 and offsetLeft 20
        ' the image starts at 130, and its width is Width times 1.5.
        Dim myScaledLeft As Single = (Me.Left * zoom) - offsetLeft
        Dim myScaledTop As Single = (Me.Top * zoom) - offsetTop
        Dim myScaledWidth As Single = Me.Width * zoom
        Dim myScaledHeight As Single = Me.Height * zoom

        Dim myScaledRect As New RectangleF(myScaledLeft, myScaledTop, myScaledWidth, myScaledHeight)

        ' A missing image for the chosen face draws nothing. ExternalException and
        ' InvalidOperationException raised while drawing are caught and dropped, so the caller's
        ' drawing pass continues past this unit.
        Try
            If Me.UnitSide = 0 Then
                If ObverseImage IsNot Nothing Then
                    graphics.DrawImage(Me.ObverseImage, myScaledRect)
                End If
            Else
                If ReverseImage IsNot Nothing Then
                    graphics.DrawImage(Me.ReverseImage, myScaledRect)
                End If
            End If

        Catch ex As ExternalException
        Catch ioe As InvalidOperationException

        End Try

    End Sub

    ''' <summary>
    ''' Reads attributes by position, not by name: first Value, then ImageIndex, Active and
    ''' UnitSide, so the element must list them in that order. The navigator returns to the element
    ''' at the end, so the caller's iterator stays on the element. No images are read here.
    ''' </summary>
    Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            Value = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ImageIndex = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' Active is converted with CBool on the raw text, while Value and ImageIndex above go
            ' through the invariant parsing helpers.
            Active = CBool(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            UnitSide = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToParent()
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the fields only, so the clone and the original share the same Image
    ''' objects.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim myClone As MoneyUnit = DirectCast(MyBase.MemberwiseClone(), MoneyUnit)
        Return myClone
    End Function

End Class

Public Class CompareByValue
    Implements IComparer(Of MoneyUnit)

    ''' <summary>
    ''' True orders by smallest Value first; False reverses the order.
    ''' </summary>
    Private _ascending As Boolean

    Public Sub New(ByVal ascending As Boolean)
        _ascending = ascending
    End Sub

    ''' <summary>
    ''' A null x returns 1 and a null y returns -1, so null units sort after all others whatever the
    ''' direction. For two units, descending order comes from swapping the operands: with values 5
    ''' and 10, ascending returns a negative number and descending a positive one.
    ''' </summary>
    Public Function Compare(ByVal x As MoneyUnit, ByVal y As MoneyUnit) As Integer Implements System.Collections.Generic.IComparer(Of MoneyUnit).Compare

        If x Is Nothing AndAlso y Is Nothing Then
            Return 0
        ElseIf x Is Nothing And y IsNot Nothing Then
            Return 1
        ElseIf x IsNot Nothing And y Is Nothing Then
            Return -1
        Else
            Dim xx, yy As MoneyUnit
            If _ascending Then
                xx = x
                yy = y
            Else
                xx = y
                yy = x
            End If
            Return xx.Value.CompareTo(yy.Value)
        End If
    End Function
End Class

Public Class CurrencyUnit
    Implements ICloneable, IWriteRead

    ''' <summary>
    ''' Both pictures are created here, so SetDimensions, the location methods, Draw, ReadXml and
    ''' Clone can use them without null checks.
    ''' </summary>
    Sub New()
        _obverseImage = New HqPicture
        _reverseImage = New HqPicture
    End Sub

#Region "properties"

    Private _name As String
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' 0 draws the obverse picture and any other value the reverse; stored in XML as an integer.
    ''' </summary>
    Private _displaySide As Integer
    Public Property DisplaySide() As Integer
        Get
            Return _displaySide
        End Get
        Set(ByVal value As Integer)
            _displaySide = value
        End Set
    End Property

    ''' <summary>
    ''' New units start active, and ReadXml changes that only if an IsActive element is present.
    ''' </summary>
    Private _isActive As Boolean = True
    Public Property IsActive() As Boolean
        Get
            Return _isActive
        End Get
        Set(ByVal value As Boolean)
            _isActive = value
        End Set
    End Property

    Private _value As Decimal
    Public Property Value() As Decimal
        Get
            Return _value
        End Get
        Set(ByVal value As Decimal)
            _value = value
        End Set
    End Property

    Private _obverseImage As HqPicture
    Friend Property ObverseImage() As HqPicture
        Get
            Return _obverseImage
        End Get
        Set(ByVal value As HqPicture)
            _obverseImage = value
        End Set
    End Property

    Private _reverseImage As HqPicture
    Friend Property ReverseImage() As HqPicture
        Get
            Return _reverseImage
        End Get
        Set(ByVal value As HqPicture)
            _reverseImage = value
        End Set
    End Property

    ''' <summary>
    ''' After SetDimensions this is the larger of the two pictures' display widths, so the unit's
    ''' box fits whichever face is shown.
    ''' </summary>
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

    ''' <summary>
    ''' Calls SetImageDisplayDimensions on both pictures and then scales the resulting display sizes
    ''' by factor percent, so factor 50 turns a 300 by 120 picture into 150 by 60. A picture with no
    ''' Image is not scaled.
    ''' </summary>
    Sub SetDimensions(ByVal factor As Integer)
        ObverseImage.SetImageDisplayDimensions()
        ReverseImage.SetImageDisplayDimensions()

        Dim myDouble As Double = factor * 0.01

        If ObverseImage.Image IsNot Nothing Then
            ObverseImage.DisplayWidth = CInt(ObverseImage.DisplayWidth * myDouble)
            ObverseImage.DisplayHeight = CInt(ObverseImage.DisplayHeight * myDouble)
        End If

        If ReverseImage.Image IsNot Nothing Then
            ReverseImage.DisplayWidth = CInt(ReverseImage.DisplayWidth * myDouble)
            ReverseImage.DisplayHeight = CInt(ReverseImage.DisplayHeight * myDouble)
        End If

        ' Width and Height take the larger face separately, so a 150 by 60 obverse and a 140 by 70
        ' reverse give a 150 by 70 unit.
        If ObverseImage.DisplayWidth > ReverseImage.DisplayWidth Then
            Me.Width = ObverseImage.DisplayWidth
        Else
            Me.Width = ReverseImage.DisplayWidth
        End If

        If ObverseImage.DisplayHeight > ReverseImage.DisplayHeight Then
            Me.Height = ObverseImage.DisplayHeight
        Else
            Me.Height = ReverseImage.DisplayHeight
        End If
    End Sub

    ''' <summary>
    ''' Keeps the unit and both pictures on the same left edge, so changing DisplaySide does not
    ''' move the piece. The Adjust methods below shift all three by the same amount to keep them
    ''' aligned.
    ''' </summary>
    Sub SetLocationLeft(ByVal left As Integer)
        Me.Left = left
        Me.ObverseImage.Left = left
        Me.ReverseImage.Left = left
    End Sub

    Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        Me.ObverseImage.Top = top
        Me.ReverseImage.Top = top
    End Sub

    Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        Me.ObverseImage.Left += leftAdjustment
        Me.ReverseImage.Left += leftAdjustment
    End Sub

    Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        Me.ObverseImage.Top += topAdjustment
        Me.ReverseImage.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' Only the picture selected by DisplaySide is drawn, and zoom and offsets are passed to it
    ''' unchanged.
    ''' </summary>
    Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)

        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If

        If Me.DisplaySide = 0 Then
            Me.ObverseImage.Draw(graphics, zoom, offsetLeft, offsetTop)
        Else
            Me.ReverseImage.Draw(graphics, zoom, offsetLeft, offsetTop)
        End If
    End Sub

    ''' <summary>
    ''' Writes a CurrencyUnit element with child elements: Value in invariant culture, IsActive and
    ''' DisplaySide through CStr, and each picture's Image as a Base64 string. Name, size and
    ''' position are not written, so ReadXml leaves them as they were.
    ''' </summary>
    Function WriteXml(ByVal myWriter As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
        If myWriter IsNot Nothing Then
            myWriter.WriteStartElement("CurrencyUnit")
            myWriter.WriteElementString("Value", Me.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
            myWriter.WriteElementString("IsActive", CStr(Me.IsActive))
            myWriter.WriteElementString("DisplaySide", CStr(Me.DisplaySide))

            If Me.ObverseImage IsNot Nothing Then
                myWriter.WriteElementString("ObverseImage", ImageUtilities.ImageToBase64String(Me.ObverseImage.Image))
            End If

            If Me.ReverseImage IsNot Nothing Then
                myWriter.WriteElementString("ReverseImage", ImageUtilities.ImageToBase64String(Me.ReverseImage.Image))
            End If

            myWriter.WriteEndElement()
        End If
        Return myWriter
    End Function

    ''' <summary>
    ''' Matches child elements by name without regard to case and in any order; unknown names are
    ''' ignored, and an element with no children changes nothing.
    ''' </summary>
    Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator IsNot Nothing Then

            Dim childIterator As XPathNodeIterator = myIterator.Current.SelectChildren(XPathNodeType.Element)
            If childIterator.Count > 0 Then
                While childIterator.MoveNext()

                    Dim name As String = childIterator.Current.Name.ToLowerInvariant()

                    If name = "Value".ToLowerInvariant() Then
                        ' Parsed in invariant form to match the invariant string that WriteXml
                        ' produces, so a saved value reads back the same under any culture.
                        Value = Utilities.DecimalStringToInvariantDecimal(childIterator.Current.Value)
                    ElseIf name = "IsActive".ToLowerInvariant() Then
                        IsActive = CBool(childIterator.Current.Value)
                    ElseIf name = "DisplaySide".ToLowerInvariant() Then
                        DisplaySide = CInt(childIterator.Current.Value)
                    ElseIf name = "ObverseImage".ToLowerInvariant() Then
                        ' After each image is decoded, SetImageDisplayDimensions runs so the
                        ' picture's display size follows the new image. The unit's own Width and
                        ' Height change only on the next SetDimensions.
                        ObverseImage.Image = ImageUtilities.ImageFromBase64String(childIterator.Current.Value)
                        ObverseImage.SetImageDisplayDimensions()
                    ElseIf name = "ReverseImage".ToLowerInvariant() Then
                        ReverseImage.Image = ImageUtilities.ImageFromBase64String(childIterator.Current.Value)
                        ReverseImage.SetImageDisplayDimensions()
                    End If
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone alone would leave both copies sharing the same pictures, so each picture is
    ''' cloned; moving or resizing the copy then leaves the original's pictures in place.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim myClone As CurrencyUnit = DirectCast(MyBase.MemberwiseClone(), CurrencyUnit)
        myClone.ObverseImage = DirectCast(ObverseImage.Clone(), HqPicture)
        myClone.ReverseImage = DirectCast(ReverseImage.Clone(), HqPicture)
        Return myClone
    End Function

End Class

Public Class CompareUnitByValue
    Implements IComparer(Of CurrencyUnit)

    Private _ascending As Boolean

    Public Sub New(ByVal ascending As Boolean)
        _ascending = ascending
    End Sub

    ''' <summary>
    ''' Same ordering rule as CompareByValue: nulls last in either direction, otherwise Value
    ''' compared with the operands swapped for descending order.
    ''' </summary>
    Public Function Compare(ByVal x As CurrencyUnit, ByVal y As CurrencyUnit) As Integer Implements System.Collections.Generic.IComparer(Of CurrencyUnit).Compare

        If x Is Nothing AndAlso y Is Nothing Then
            Return 0
        ElseIf x Is Nothing And y IsNot Nothing Then
            Return 1
        ElseIf x IsNot Nothing And y Is Nothing Then
            Return -1
        Else
            Dim xx, yy As CurrencyUnit
            If _ascending Then
                xx = x
                yy = y
            Else
                xx = y
                yy = x
            End If
            Return xx.Value.CompareTo(yy.Value)
        End If
    End Function
End Class

End Namespace
