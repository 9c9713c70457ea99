' Holds one place-value problem: a decimal number, its split into digit entries, which entry is
' chosen, and the place-value name that answers it. After DecimalValue changes, ValueToDigits,
' DetermineSelectedDigitIndex and SetPlaceValue must be called in that order, since each reads
' what the previous one produced. Only the number and the chosen index are written to and read
' from XML.
Option Explicit On

Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyMath

Public Class PlaceValueValueSet
    Implements ICloneable

    Private _decimalValue As Decimal
    Private _decimalPlaces As Integer
    Private _digitizedNumber As New PlaceValueDigitizedNumber
    Private _solution As String
    Private _selectedDigitIndex As Integer

    Public Property DecimalValue() As Decimal
        Get
            Return _decimalValue
        End Get
        Set(ByVal value As Decimal)
            _decimalValue = value
        End Set
    End Property

    Public Property DecimalPlaces() As Integer
        Get
            Return _decimalPlaces
        End Get
        Set(ByVal value As Integer)
            _decimalPlaces = value
        End Set
    End Property

    Public Property DigitizedNumber() As PlaceValueDigitizedNumber
        Get
            Return _digitizedNumber
        End Get
        Set(ByVal value As PlaceValueDigitizedNumber)
            _digitizedNumber = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Public Property SelectedDigitIndex() As Integer
        Get
            Return _selectedDigitIndex
        End Get
        Set(ByVal value As Integer)
            _selectedDigitIndex = value
        End Set
    End Property

    Public Sub ValueToDigits()
        ' Example: 3.500 becomes 3.5, so places is 1.
        Dim places As Integer
        'remove trailing 0's in decimal
        Dim workspace As Decimal = MyMath.Utilities.RemoveTrailingZerosInDecimal(Me.DecimalValue)
        'get the number of decimal places and store in a field variable for later use
        places = MyMath.Utilities.GetNumberOfDecimalPlaces(workspace)
        ' Kept because FormattedValue builds its format string from it.
        Me.DecimalPlaces = places
        Me.DigitizedNumber.NumberToDigits(Me.FormattedValue(), places)
    End Sub

    Public Sub DetermineSelectedDigitIndex()

        Const maxAttempts As Integer = 100
        Dim attempts As Integer = 0
        Dim index As Integer
        Do
            ' Draws random positions and keeps the first whose entry is flagged NumericValue.
            ' After 101 misses the loop stops and SelectedDigitIndex keeps its earlier value.
            index = MyMath.Utilities.GetRandomInteger(0, Me.DigitizedNumber.Digits.Count)
            If Me.DigitizedNumber.Digits(index).NumericValue = True Then
                Me.SelectedDigitIndex = index
                Exit Do
            End If
            attempts += 1
        Loop Until attempts > maxAttempts

    End Sub

    Public Sub SetPlaceValue()
        Dim i As Integer
        ' Every flag is cleared first, so at most one digit ends up underlined.
        For i = 0 To Me.DigitizedNumber.Digits.Count - 1
            Me.DigitizedNumber.Digits(i).Selected = False
        Next

        Try
            Me.DigitizedNumber.Digits(Me.SelectedDigitIndex).Selected = True
            Me.Solution = Me.DigitizedNumber.Digits(Me.SelectedDigitIndex).PlaceValue
        Catch ex As ArgumentOutOfRangeException
            Me.Solution = "Error"
        End Try

    End Sub

    Private Function FormattedValue() As String

        If FormWorkspace.AppSettings.DigitGrouping = True Then
            ' With grouping on, the N format uses the stored place count and the current culture's
            ' group separator; for example 12345.5 with one place gives 12,345.5 under en-US.
            Dim s As String = "N" & Me.DecimalPlaces
            Return Me.DecimalValue.ToString(s, System.Globalization.CultureInfo.CurrentCulture)
        Else
            Return CStr(Me.DecimalValue)
        End If

    End Function

    Public Sub Clear()
        Me.DigitizedNumber.Clear()
    End Sub

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter

        If Not writer Is Nothing Then
            writer.WriteStartElement("valueSet")
            ' Invariant culture keeps the decimal separator fixed regardless of the user's
            ' settings, matching the invariant parse in ReadXml.
            writer.WriteAttributeString("value", Me.DecimalValue.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("selectedDigitIndex", Me.SelectedDigitIndex.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If

        Return writer

    End Function

    Public Sub ReadXml(iterator As XPathNodeIterator)

        If Not iterator Is Nothing Then
            ' Attributes are read by position, so they must stay in the order WriteXml writes
            ' them: value first, then selectedDigitIndex. Digits and solution are not rebuilt
            ' here.
            iterator.Current.MoveToFirstAttribute()
            Me.DecimalValue = MyMath.Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Me.SelectedDigitIndex = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        End If

    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim c As PlaceValueValueSet = DirectCast(Me.MemberwiseClone(), PlaceValueValueSet)
        ' The digits are cloned too, so Selected flags set on the copy do not change the original.
        c.DigitizedNumber = DirectCast(Me.DigitizedNumber.Clone, PlaceValueDigitizedNumber)
        Return c
    End Function

End Class
