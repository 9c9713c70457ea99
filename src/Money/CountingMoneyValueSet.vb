' Holds the currency units of one counting-money exercise and turns their total value into the
' answer text, formatted by CurrencyDisplay or, when AnswerAsCents is not None, as a whole number
' of cents. CurrencyUnits holds this exercise's units. CurrencyUnitCollection is a catalogue used
' only when reading the older XML layout, where stored values are matched against it and cloned.
' ReadXml tries the current layout first and falls back to the older one when no units were read.
Imports System.Xml
Imports System.Xml.xpath
Imports System.Globalization

Namespace Money

    Public Class CountingMoneyValueSet
        Implements ICloneable, IWriteRead

#Region "Properties"

        ''' <summary>
        ''' The reference is read-only but its contents change through ReadXml and callers. Order
        ''' matters, because IsEqual and the layout both work by position.
        ''' </summary>
        Private _currencyUnits As New MyCollections.TCollection(Of CurrencyUnit)
        Friend ReadOnly Property CurrencyUnits() As MyCollections.TCollection(Of CurrencyUnit)
            Get
                Return _currencyUnits
            End Get
        End Property

        ''' <summary>
        ''' Must be filled before ReadXml for the older layout to produce any units, since it
        ''' supplies the units that stored values are matched to.
        ''' </summary>
        Private _currencyUnitCollection As New MyCollections.TCollection(Of CurrencyUnit)
        Friend Property CurrencyUnitCollection() As MyCollections.TCollection(Of CurrencyUnit)
            Get
                Return _currencyUnitCollection
            End Get
            Set(ByVal value As MyCollections.TCollection(Of CurrencyUnit))
                _currencyUnitCollection = value
            End Set
        End Property

        Private _currencyDisplay As CurrencyDisplayEnumeration
        Public Property CurrencyDisplay() As CurrencyDisplayEnumeration
            Get
                Return _currencyDisplay
            End Get
            Set(ByVal value As CurrencyDisplayEnumeration)
                _currencyDisplay = value
            End Set
        End Property

        Private _answerAsCents As AnswerAsCentsEnumeration = AnswerAsCentsEnumeration.None
        Public Property AnswerAsCents() As AnswerAsCentsEnumeration
            Get
                Return _answerAsCents
            End Get
            Set(ByVal value As AnswerAsCentsEnumeration)
                _answerAsCents = value
            End Set
        End Property

        Private _solution As String
        Public Property Solution() As String
            Get
                Return _solution
            End Get
            Set(ByVal value As String)
                _solution = value
            End Set
        End Property
#End Region

#Region "Solution"

        ''' <summary>
        ''' The answer comes from the sum of all unit values. If neither Select Case branch matches,
        ''' Solution keeps its previous value.
        ''' </summary>
        Public Sub CalculateSolution()
            Dim symbol As String = String.Empty
            Dim totalValue As Decimal = CalculateTotalValue(CurrencyUnits)
            If AnswerAsCents = AnswerAsCentsEnumeration.None Then
                Select Case CurrencyDisplay
                    Case CurrencyDisplayEnumeration.Dollar
                        symbol = My.Resources.SymbolCurrencyDollar
                        Solution = symbol & MyMath.Utilities.NumberToCurrencyFormat(totalValue)
                    Case CurrencyDisplayEnumeration.EuroPreceding
                        symbol = My.Resources.SymbolCurrencyEuro
                        Solution = symbol & " " & MyMath.Utilities.NumberToCurrencyFormat(totalValue)
                    Case CurrencyDisplayEnumeration.EuroTrailing
                        symbol = My.Resources.SymbolCurrencyEuro
                        Solution = MyMath.Utilities.NumberToCurrencyFormat(totalValue) & " " & symbol
                    Case CurrencyDisplayEnumeration.Pound
                        symbol = My.Resources.SymbolCurrencyPound
                        Solution = symbol & MyMath.Utilities.NumberToCurrencyFormat(totalValue)
                    Case CurrencyDisplayEnumeration.SystemDefault
                        Solution = MyMath.Utilities.NumberToSystemCurrencyFormat(totalValue)
                End Select
            Else
                Select Case AnswerAsCents
                    Case AnswerAsCentsEnumeration.Dollar
                        ' For cent answers, the total is multiplied by 100 and formatted with no
                        ' decimals and the current culture's grouping. For example, 12.50 becomes
                        ' "1,250" under a comma-grouping culture, then the cent suffix is added.
                        Solution = (totalValue * 100).ToString("n0", CultureInfo.CurrentCulture) & My.Resources.SymbolCurrencyCent
                    Case AnswerAsCentsEnumeration.Euro
                        Solution = (totalValue * 100).ToString("n0", CultureInfo.CurrentCulture) & "c"
                    Case AnswerAsCentsEnumeration.Pound
                        Solution = (totalValue * 100).ToString("n0", CultureInfo.CurrentCulture) & "p"
                End Select
            End If

        End Sub

        ''' <summary>
        ''' An empty collection gives 0, which formats as a zero amount.
        ''' </summary>
        Private Shared Function CalculateTotalValue(units As MyCollections.TCollection(Of CurrencyUnit)) As Decimal
            Dim total As Decimal
            For Each unit As CurrencyUnit In units
                total += unit.Value
            Next
            Return total
        End Function
#End Region

#Region "Compare"

        ''' <summary>
        ''' Compares only unit values, position by position. The same values in a different order
        ''' count as unequal, and the solution and display settings are ignored. target must not be
        ''' Nothing.
        ''' </summary>
        Public Function IsEqual(target As CountingMoneyValueSet) As Boolean
            If target.CurrencyUnits.Count <> CurrencyUnits.Count Then Return False
            For i As Integer = 0 To target.CurrencyUnits.Count - 1
                If target.CurrencyUnits(i).Value <> CurrencyUnits(i).Value Then Return False
            Next
            Return True
        End Function

#End Region
#Region "XmlSerial"
        ''' <summary>
        ''' Only the solution text and the units are written, so reading back restores the solution
        ''' as stored text rather than recomputing it.
        ''' </summary>
        Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
            If writer Is Nothing Then Return Nothing
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("solution", Solution)
            CurrencyUnits.WriteXml(writer, "CurrencyUnits")
            writer.WriteEndElement()
            Return writer
        End Function

        Public Sub ReadXml(myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
            If myIterator Is Nothing Then Exit Sub
            Dim key As String
            ' Reads only the first attribute and keeps it when its name is "solution", ignoring
            ' case.
            myIterator.Current.MoveToFirstAttribute()
            key = myIterator.Current.Name.ToLowerInvariant
            If key = "solution".ToLowerInvariant Then Solution = myIterator.Current.Value
            ' Returns from the attribute to the element so the unit collection can read its
            ' children.
            myIterator.Current.MoveToParent()
            CurrencyUnits.ReadXml(myIterator, "CurrencyUnits", "Money.CurrencyUnit")
            ' An empty result is taken to mean the older layout, which is then read instead.
            If CurrencyUnits.Count = 0 Then ReadXmlLegacy(myIterator)
        End Sub

        Private Sub ReadXmlLegacy(myIterator As XPathNodeIterator)

            ' Declare
            Dim moneyUnitIterator As XPathNodeIterator
            Dim propertyIterator As XPathNodeIterator
            Dim propertyValueIterator As XPathNodeIterator
            Dim moneyUnit As MoneyUnit
            Dim moneyUnitCollection As New MyCollections.TCollection(Of MoneyUnit)

            ' Gather moneyUnits
            moneyUnitIterator = myIterator.Current.SelectDescendants("units", "http://www.zallalor.com", True)
            If moneyUnitIterator.Count > 0 Then
                moneyUnitIterator.MoveNext()
                propertyIterator = moneyUnitIterator.Current.SelectChildren(XPathNodeType.Element)
                If propertyIterator.Count > 0 Then
                    While propertyIterator.MoveNext
                        moneyUnit = New MoneyUnit
                        propertyValueIterator = propertyIterator.Current.SelectChildren(XPathNodeType.Element)
                        moneyUnit.ReadXml(propertyValueIterator)
                        moneyUnitCollection.Add(moneyUnit)
                    End While
                End If
            End If

            ' Moneyunit to CurrencyUnit
            Dim myCurrencyUnit As CurrencyUnit = Nothing
            For Each myMoneyUnit As MoneyUnit In moneyUnitCollection
                ' Takes the first catalogue unit with the same value, clones it and carries over
                ' the active flag. Stored values with no match in the catalogue produce no unit.
                For Each myCuCol As CurrencyUnit In CurrencyUnitCollection
                    If myMoneyUnit.Value = myCuCol.Value Then
                        myCurrencyUnit = DirectCast(myCuCol.Clone, CurrencyUnit)
                        myCurrencyUnit.IsActive = myMoneyUnit.Active
                        CurrencyUnits.Add(myCurrencyUnit)
                        Exit For
                    End If
                Next
            Next
        End Sub

#End Region

#Region "Clone"
        ''' <summary>
        ''' The copy gets its own cloned unit collection. The catalogue reference and the simple
        ''' fields are carried over as MemberwiseClone left them.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As CountingMoneyValueSet = DirectCast(Me.MemberwiseClone(), CountingMoneyValueSet)
            copy._currencyUnits = DirectCast(Me.CurrencyUnits.Clone(), MyCollections.TCollection(Of CurrencyUnit))
            Return copy
        End Function

#End Region
    End Class
End Namespace
