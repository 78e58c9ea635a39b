''' <summary>
''' Builds price-embedding EAN-13 barcodes and GS1-128 scans with modulo-10 arithmetic over digit
''' strings. The price verifier functions run each price digit through the weighting tables below
''' and reduce the sum to one digit. CalculateEANCheckDigit then appends the final check digit. The
''' two BuildEAN13 builders turn a decimal price into whole cents and join code, verifier and price.
''' BuildEAN128 completes the GTIN with the same check routine before filling an EAN128 object.
''' Every member is Shared, and the tables are read-only, so calls share no changing state.
''' </summary>
Public Class EANFunctions
    ''' <summary>
    ''' Each table is indexed by one digit, 0 to 9, and gives that digit's weighted value; each
    ''' price position uses the table its verifier function picks for it.
    ''' </summary>
    Private Shared ReadOnly WeightingFactor2Minus() As Integer = {0, 2, 4, 6, 8, 9, 1, 3, 5, 7}
    Private Shared ReadOnly WeightingFactor3() As Integer = {0, 3, 6, 9, 2, 5, 8, 1, 4, 7}
    Private Shared ReadOnly WeightingFactor5Plus() As Integer = {0, 5, 1, 6, 2, 7, 3, 8, 4, 9}
    Private Shared ReadOnly WeightingFactor5Minus() As Integer = {0, 5, 9, 4, 8, 3, 7, 2, 6, 1}
    Private Shared ReadOnly WeightingFactor5MinusReverse() As Integer = {0, 9, 7, 5, 3, 1, 8, 6, 4, 2}

    ''' <summary>
    ''' Calculates the price verifier digit for a 4 digit price field of a 13 digit EAN
    ''' </summary>
    ''' <param name="strPriceField">the 4 digit price field of the barcode</param>
    ''' <returns>single price verifier digit</returns>
    Public Shared Function CalculateEAN13PriceVerifier4(ByVal strPriceField As String) As String
        ' Only the length is checked; a non-digit character makes Integer.Parse throw a
        ' FormatException below.
        If Not strPriceField.Length = 4 Then
            Throw New ArgumentException("Price field must be 4 digits")
        End If

        Dim intCalc As Integer
        Dim intDigit As Integer

        intDigit = Integer.Parse(strPriceField.Chars(0))
        intCalc += WeightingFactor2Minus(intDigit)

        intDigit = Integer.Parse(strPriceField.Chars(1))
        intCalc += WeightingFactor2Minus(intDigit)

        intDigit = Integer.Parse(strPriceField.Chars(2))
        intCalc += WeightingFactor3(intDigit)

        intDigit = Integer.Parse(strPriceField.Chars(3))
        intCalc += WeightingFactor5Minus(intDigit)

        ' Example: "1234" gives 2 + 4 + 9 + 8 = 23, times 3 is 69, so the verifier is 9; the
        ' integer is converted to a string on return.
        intCalc *= 3

        Return (intCalc Mod 10)
    End Function

    Public Shared Function CalculateEAN13PriceVerifier5(ByVal strPriceField As String) As String
        If Not strPriceField.Length = 5 Then
            Throw New ArgumentException("Price field must be 5 digits")
        End If

        Dim intCalc As Integer
        Dim intDigit As Integer

        intDigit = Integer.Parse(strPriceField.Chars(0))
        intCalc += WeightingFactor5Plus(intDigit)

        intDigit = Integer.Parse(strPriceField.Chars(1))
        intCalc += WeightingFactor2Minus(intDigit)

        intDigit = Integer.Parse(strPriceField.Chars(2))
        intCalc += WeightingFactor5Minus(intDigit)

        intDigit = Integer.Parse(strPriceField.Chars(3))
        intCalc += WeightingFactor5Plus(intDigit)

        intDigit = Integer.Parse(strPriceField.Chars(4))
        intCalc += WeightingFactor2Minus(intDigit)

        ' (20 - (x + 10)) Mod 10 equals (10 - x) Mod 10 for x in 0 to 9. Example: "01234" sums to
        ' 0 + 2 + 9 + 6 + 6 = 23, so the index is 7, and the reverse table gives 6.
        intDigit = (20 - ((intCalc Mod 10) + 10)) Mod 10
        Return WeightingFactor5MinusReverse(intDigit)

    End Function

    Public Shared Function CalculateEANCheckDigit(ByVal strBarcode As String) As String
        Dim intCalc As Integer
        Dim intDigit As Integer

        Dim i As Integer
        ' Weights count from the right: the last digit and every second one before it get 3 and
        ' the rest get 1, so the routine serves strings of any length; an empty string yields 0.
        For i = strBarcode.Length - 1 To 0 Step -2
            intCalc += Integer.Parse(strBarcode.Chars(i))
        Next

        intCalc *= 3

        For i = strBarcode.Length - 2 To 0 Step -2
            intCalc += Integer.Parse(strBarcode.Chars(i))
        Next

        ' Example: for "400638133393" the weight-3 digits sum to 23, which gives 69, and the
        ' others sum to 20, a total of 89, so the check digit is 1.
        intDigit = (20 - ((intCalc Mod 10) + 10)) Mod 10

        Return intDigit
    End Function

    Public Shared Function BuildEAN13Varialbe4Digit(ByVal strCode As String, ByVal decPrice As Decimal) As String
        ' Math.Round on a Decimal rounds halves to even, so 12.345 gives 1234 cents. The range
        ' check runs on the rounded cents.
        decPrice = Math.Round(decPrice * 100D)
        If Not strCode.Length = 7 Then
            Throw New ArgumentException("Product code must be 7 digits.")
        End If

        If (decPrice < 0D OrElse decPrice > 9999D) Then
            Throw New ArgumentException("Price must be between $0.00 and $99.99 inclusive.")
        End If

        Dim strPrice As String
        Dim strPriceVerifier As String
        Dim strPartialBarcode As String
        Dim strCompleteBarcode As String

        ' 5.07 becomes 507 and then "0507". The code, verifier, price and check digit then make 13
        ' characters.
        strPrice = decPrice.ToString.PadLeft(4, "0"c)
        strPriceVerifier = CalculateEAN13PriceVerifier4(strPrice)
        strPartialBarcode = strCode & strPriceVerifier & strPrice
        strCompleteBarcode = strPartialBarcode & CalculateEANCheckDigit(strPartialBarcode)

        Return strCompleteBarcode
    End Function

    Public Shared Function BuildEAN13Varialbe5Digit(ByVal strCode As String, ByVal decPrice As Decimal) As String
        decPrice = Math.Round(decPrice * 100D)
        If Not strCode.Length = 6 Then
            Throw New ArgumentException("Product code must be 6 digits.")
        End If

        If (decPrice < 0D OrElse decPrice > 99999D) Then
            Throw New ArgumentException("Price must be between $0.00 and $999.99 inclusive.")
        End If

        Dim strPrice As String
        Dim strPriceVerifier As String
        Dim strPartialBarcode As String
        Dim strCompleteBarcode As String

        ' Same layout with a 6-digit code and a 5-digit price: 123.45 gives "12345", again 13
        ' characters in total.
        strPrice = decPrice.ToString.PadLeft(5, "0"c)
        strPriceVerifier = CalculateEAN13PriceVerifier5(strPrice)
        strPartialBarcode = strCode & strPriceVerifier & strPrice
        strCompleteBarcode = strPartialBarcode & CalculateEANCheckDigit(strPartialBarcode)

        Return strCompleteBarcode
    End Function

    ''' <summary>
    ''' Builds a GS1-128 scan from a product code and the optional parts, each left out when
    ''' Nothing. A 12-digit code gets a leading "1" and a 13-digit code its check digit, so the
    ''' GTIN always has 14 digits. Item1 is the element string as a scanner sends it, Item2 the
    ''' barcode it was compiled from.
    ''' </summary>
    Public Shared Function BuildEAN128(ByVal strCode As String, ByVal dtmProductionDate As Date?, ByVal dtmBestBeforeDate As Date?, ByVal strSerialNo As String,
                                       ByVal intQuantity As Integer?, ByVal decPricePerUnit As Decimal?, ByVal decNetWeight As Decimal?, ByVal decAmountPayable As Decimal?) As Tuple(Of String, Valtatia.Barcoding.Parsing.EAN128)
        Dim objBarcode As New Valtatia.Barcoding.Parsing.EAN128

        ' The "1" is prefixed before the check digit is computed, so the check covers it. Codes
        ' that do not have 12 or 13 characters are stored unchanged.
        If strCode.Length = 12 Then
            objBarcode.GTIN = "1" & strCode & CalculateEANCheckDigit("1" & strCode)
        ElseIf strCode.Length = 13 Then
            objBarcode.GTIN = strCode & CalculateEANCheckDigit(strCode)
        Else
            objBarcode.GTIN = strCode
        End If

        objBarcode.ProductionDate = dtmProductionDate
        objBarcode.BestBeforeDate = dtmBestBeforeDate
        ' An empty serial number becomes Nothing, the same as an omitted part.
        objBarcode.SerialNo = If(String.IsNullOrEmpty(strSerialNo), Nothing, strSerialNo)
        objBarcode.Quantity = intQuantity
        objBarcode.PricePerUnit = decPricePerUnit
        objBarcode.NetWeight = decNetWeight
        objBarcode.AmountPayable = decAmountPayable

        Return Tuple.Create(objBarcode.Compile(), objBarcode)
    End Function

End Class
