Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Money
    ''' <summary>
    ''' The sums and texts of the shopping problems. Rates are percentages, so 8 means 8 percent;
    ''' amounts are rounded to cents.
    ''' </summary>
    Friend Module ShoppingUtilities

        ''' <summary>
        ''' The notes a buyer may pay with; the smallest above the total is paid.
        ''' </summary>
        Private ReadOnly Notes As Decimal() = {1D, 5D, 10D, 20D, 50D, 100D}

        ''' <summary>
        ''' "a pen", "a pen and an apple", "a pen, a cup and an apple".
        ''' </summary>
        Public Function GetItemsString(ByVal items As TCollection(Of ShoppingItem)) As String
            Dim parts As New List(Of String)
            For Each item As ShoppingItem In items
                Dim article As String = If("aeiouAEIOU".IndexOf(item.Singular.Substring(0, 1), StringComparison.Ordinal) >= 0, "an ", "a ")
                parts.Add(article & item.Singular)
            Next
            If parts.Count < 2 Then Return String.Join(String.Empty, parts)
            Return String.Join(", ", parts.Take(parts.Count - 1)) & " and " & parts.Last()
        End Function

        Public Function CalculateTotalItemsCost(ByVal items As TCollection(Of ShoppingItem)) As Decimal
            Dim total As Decimal
            For Each item As ShoppingItem In items
                total += item.UnitPrice
            Next
            Return total
        End Function

        ''' <summary>
        ''' The smallest note above the total, or the next whole hundred when no note is enough.
        ''' </summary>
        Public Function CalculateAmountPaid(ByVal totalItemsCost As Decimal) As Decimal
            For Each note As Decimal In Notes
                If note > totalItemsCost Then Return note
            Next
            Return (Decimal.Floor(totalItemsCost / 100) + 1) * 100
        End Function

        Public Function CalculateChange(ByVal totalItemsCost As Decimal, ByVal amountPaid As Decimal) As Decimal
            Return amountPaid - totalItemsCost
        End Function

        Public Function CalculateSalesTax(ByVal salesTaxRate As Decimal, ByVal amount As Decimal) As Decimal
            Return Math.Round(amount * salesTaxRate / 100, 2, MidpointRounding.AwayFromZero)
        End Function

        Public Function CalculateDiscount(ByVal discountRate As Decimal, ByVal amount As Decimal) As Decimal
            Return Math.Round(amount * discountRate / 100, 2, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>
        ''' In the system currency format, as the price list shows prices.
        ''' </summary>
        Public Function ToCurrencyString(ByVal amount As Decimal) As String
            Return MyMath.Utilities.NumberToSystemCurrencyFormat(amount)
        End Function

        Public Function ToPercentString(ByVal rate As Decimal) As String
            Return rate.ToString("0.##", Globalization.CultureInfo.CurrentCulture) & "%"
        End Function

    End Module
End Namespace
