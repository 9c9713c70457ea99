Imports System.Globalization

''' <summary>
''' Holds one clock: its time, its clock face, the set's clock type and 24 hour format, and the
''' direction of the question (0 digital to analog, 1 analog to digital).
''' </summary>
Public Class TellingTimeValueSet
    Implements ICloneable

#Region "Public Properties"

    ''' <summary>
    ''' None of the setters checks ranges. Hour, Minutes and Seconds reach the clocks exactly as
    ''' stored.
    ''' </summary>
    Private _hour As Integer
    Property Hour() As Integer
        Get
            Return _hour
        End Get
        Set(ByVal value As Integer)
            _hour = value
        End Set
    End Property

    Private _minutes As Integer
    Property Minutes() As Integer
        Get
            Return _minutes
        End Get
        Set(ByVal value As Integer)
            _minutes = value
        End Set
    End Property

    Private _seconds As Integer
    Property Seconds() As Integer
        Get
            Return _seconds
        End Get
        Set(ByVal value As Integer)
            _seconds = value
        End Set
    End Property

    ''' <summary>
    ''' A plain integer passed unchanged to the analog clock's ClockFace.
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

    Private _clockType As TimeClockEnumeration
    Property ClockType() As TimeClockEnumeration
        Get
            Return _clockType
        End Get
        Set(ByVal value As TimeClockEnumeration)
            _clockType = value
        End Set
    End Property

    Private _format24Hour As TimeFormat24HourEnumeration
    Property Format24Hour() As TimeFormat24HourEnumeration
        Get
            Return _format24Hour
        End Get
        Set(ByVal value As TimeFormat24HourEnumeration)
            _format24Hour = value
        End Set
    End Property

    ''' <summary>
    ''' Only 0 and 1 have meaning. TellingTimeExercise tests for just those two values when it picks
    ''' the active clock.
    ''' </summary>
    Private _conversion As Integer
    Property Conversion() As Integer
        Get
            Return _conversion
        End Get
        Set(ByVal value As Integer)
            _conversion = value
        End Set
    End Property

#End Region

#Region " Xml "

    ''' <summary>
    ''' With no writer, nothing is written and Nothing is returned. Enumerations are written as
    ''' their integer values, and every number uses the invariant culture, so ReadXml's CInt parses
    ''' them the same way on any machine.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("hour", Hour.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("minutes", Minutes.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("seconds", Seconds.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("clockFace", ClockFace.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("clockType", CInt(ClockType).ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("format24Hour", CInt(Format24Hour).ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("conversion", Conversion.ToString(CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' The iterator's current node is the valueSet element; each of its attributes is applied.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator)
        ' An element with no attributes reads nothing and leaves the iterator where it is. Any
        ' attribute that is missing keeps the property's current value.
        If myIterator IsNot Nothing AndAlso myIterator.Current.MoveToFirstAttribute() Then
            Do
                ' Each attribute's value is converted with CInt before its name is checked. So
                ' every attribute, known or not, must hold text that CInt accepts.
                Dim value As Integer = CInt(myIterator.Current.Value)
                ' Attribute names not listed here are skipped.
                Select Case myIterator.Current.Name
                    Case "hour" : Hour = value
                    Case "minutes" : Minutes = value
                    Case "seconds" : Seconds = value
                    Case "clockFace" : ClockFace = value
                    Case "clockType" : ClockType = CType(value, TimeClockEnumeration)
                    Case "format24Hour" : Format24Hour = CType(value, TimeFormat24HourEnumeration)
                    Case "conversion" : Conversion = value
                End Select
            Loop While myIterator.Current.MoveToNextAttribute()
            ' Returns the navigator from the last attribute to the valueSet element, so the
            ' caller's position is the same as it was before the call.
            myIterator.Current.MoveToParent()
        End If
    End Sub

#End Region

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is an Integer or an enumeration, so a shallow copy is already independent of
        ' the original.
        Return MemberwiseClone()
    End Function

End Class
