' Holds the two numbers of a comparison exercise and the sign relating them, and saves and loads
' them as one valueSet XML element. CompareValues derives the sign from the decimal values only.
' The integer values are stored and serialized but take no part in the comparison. ReadXml reads
' attributes by position, so it depends on the order in which WriteXml writes them.
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyMath.Utilities

Public Class ComparingNumbersValueSet
    Implements ICloneable

#Region "Private Variables"
    Private _iValue1 As Integer
    Private _dValue1 As Decimal
    Private _iValue2 As Integer
    Private _dValue2 As Decimal
    ''' <summary>
    ''' Holds "&gt;", "&lt;" or "=" after CompareValues, or whatever ReadXml loaded. It is Nothing
    ''' until one of them runs.
    ''' </summary>
    Private _comparison As String
#End Region

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region

#Region "Public Properties"

    Public Property IValue1() As Integer
        Get
            Return _iValue1
        End Get
        Set(ByVal value As Integer)
            _iValue1 = value
        End Set
    End Property

    Public Property DValue1() As Decimal
        Get
            Return _dValue1
        End Get
        Set(ByVal value As Decimal)
            _dValue1 = value
        End Set
    End Property

    Public Property IValue2() As Integer
        Get
            Return _iValue2
        End Get
        Set(ByVal value As Integer)
            _iValue2 = value
        End Set
    End Property

    Public Property DValue2() As Decimal
        Get
            Return _dValue2
        End Get
        Set(ByVal value As Decimal)
            _dValue2 = value
        End Set
    End Property

    Public Property Comparison() As String
        Get
            Return _comparison
        End Get
        Set(ByVal value As String)
            _comparison = value
        End Set
    End Property

#End Region

#Region "Public Sub Routines"

    ''' <summary>
    ''' Only the decimals are compared: 3.5 and 2 give "&gt;", and 2.50 and 2.5 give "=" because
    ''' Decimal comparison ignores trailing zeros.
    ''' </summary>
    Public Sub CompareValues()
        If Me.DValue1 > Me.DValue2 Then
            Me.Comparison = ">"
        ElseIf Me.DValue1 < Me.DValue2 Then
            Me.Comparison = "<"
        Else
            Me.Comparison = "="
        End If
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        ' A null writer writes nothing and is returned as is.
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps the decimal point a period whatever the user's locale, so
            ' 2.5 is always written as "2.5".
            writer.WriteAttributeString("integerValue1", Me.IValue1.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("decimalValue1", Me.DValue1.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("integerValue2", Me.IValue2.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("decimalValue2", Me.DValue2.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("comparison", Me.Comparison)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' Attributes are taken by position (integerValue1, decimalValue1, integerValue2,
            ' decimalValue2, comparison), matching WriteXml; their names are not checked.
            iterator.Current.MoveToFirstAttribute()
            Dim temp As String = iterator.Current.Value
            ' An empty attribute leaves the current field value unchanged.
            If temp <> String.Empty Then
                Me.IValue1 = IntegerStringToInvariantInteger(temp)
            End If
            iterator.Current.MoveToNextAttribute()
            temp = iterator.Current.Value
            If temp <> String.Empty Then
                Me.DValue1 = DecimalStringToInvariantDecimal(temp)
            End If
            iterator.Current.MoveToNextAttribute()
            temp = iterator.Current.Value
            If temp <> String.Empty Then
                Me.IValue2 = IntegerStringToInvariantInteger(temp)
            End If
            iterator.Current.MoveToNextAttribute()
            temp = iterator.Current.Value
            If temp <> String.Empty Then
                Me.DValue2 = DecimalStringToInvariantDecimal(temp)
            End If
            iterator.Current.MoveToNextAttribute()
            temp = iterator.Current.Value
            If temp <> String.Empty Then
                Me.Comparison = temp
            End If
        End If

    End Sub

    Function Clone() As Object Implements System.ICloneable.Clone
        ' A shallow copy is enough because every field is a value type or an immutable String.
        Return MemberwiseClone()
    End Function
#End Region

End Class
