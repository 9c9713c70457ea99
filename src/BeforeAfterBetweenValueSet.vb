' Holds the three integers and the activity type for one before/after/between exercise and picks
' that activity at random from a list. Stores the set as a valueSet element whose attributes
' ReadXml reads back by position. Answer is neither written nor read by the XML methods.
Imports System.Xml
Imports System.Globalization
Imports System.Xml.XPath


Public Class BeforeAfterBetweenValueSet
    Implements ICloneable

#Region "Properties - Public"
    Private _value1 As Integer
    Private _value2 As Integer
    Private _value3 As Integer
    Private _activityType As String = String.Empty
    Private _answer As String

    Public Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(value As Integer)
            _value1 = value
        End Set
    End Property
    Public Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(value As Integer)
            _value2 = value
        End Set
    End Property
    Public Property Value3() As Integer
        Get
            Return _value3
        End Get
        Set(value As Integer)
            _value3 = value
        End Set
    End Property
    Public Property ActivityType() As String
        Get
            Return _activityType
        End Get
        Set(value As String)
            _activityType = value
        End Set
    End Property
    Public Property Answer() As String
        Get
            Return _answer
        End Get
        Set(value As String)
            _answer = value
        End Set
    End Property

#End Region
#Region "Methods - Public"

    ''' <summary>
    ''' Picks one entry through GetRandomInteger with the bounds 0 and the list count, then stores
    ''' that entry's string form. A null list throws before anything changes.
    ''' </summary>
    Public Sub SetActivityType(ByVal activityTypes As ArrayList)
        If activityTypes Is Nothing Then Throw New ArgumentNullException("activityTypes")

        Dim index As Integer = MyMath.Utilities.GetRandomInteger(0, activityTypes.Count)

        Me.ActivityType = activityTypes.Item(index).ToString
    End Sub

    ''' <summary>
    ''' Numbers are written with the invariant culture, so a file reads the same under any locale. A
    ''' null writer is returned as is and nothing is written. The attribute order matters because
    ''' ReadXml reads by position.
    ''' </summary>
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")

            writer.WriteAttributeString("value1", Me.Value1.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value2", Me.Value2.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("value3", Me.Value3.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("activityType", Me.ActivityType)

            writer.WriteEndElement()
        End If

        Return writer
    End Function

    ''' <summary>
    ''' Reads attributes purely in order (value1, value2, value3, activityType) starting from the
    ''' first, without checking their names, so the element must follow WriteXml's order. A null
    ''' iterator leaves the set unchanged.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If Not iterator Is Nothing Then
            iterator.Current.MoveToFirstAttribute()

            Me.Value1 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()

            Me.Value2 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()

            Me.Value3 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()

            Me.ActivityType = iterator.Current.Value
        End If
    End Sub
    ''' <summary>
    ''' A shallow copy is enough because every field is an Integer or an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return CType(Me.MemberwiseClone, BeforeAfterBetweenValueSet)
    End Function

#End Region

End Class
