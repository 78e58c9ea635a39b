Imports System.Globalization
Imports System.Text

Namespace Barcoding.Parsing
    ''' <summary>
    ''' A GS1-128 element string: parsed from scanner data (FNC1 sent as the GS character, an
    ''' optional symbology identifier such as "]C1" in front), or built from its properties with Compile.
    ''' </summary>
    Public Class EAN128
        Private Const FNC1 As Char = ChrW(29)

        Public Property GTIN As String
        Public Property SerialNo As String
        ''' <summary>Net weight in kilograms (AI 310n).</summary>
        Public Property NetWeight As Decimal?
        ''' <summary>Amount payable in one currency area (AI 390n or 392n).</summary>
        Public Property AmountPayable As Decimal?
        ''' <summary>Price per unit of measure (AI 8005, six digits in hundredths).</summary>
        Public Property PricePerUnit As Decimal?
        ''' <summary>Amount payable per unit of measure in one currency area (AI 395n).</summary>
        Public Property PricePerUnitSingleMonetaryArea As Decimal?
        ''' <summary>Count of items (AI 30, or AI 37 on logistic units).</summary>
        Public Property Quantity As Integer?
        Public Property BestBeforeDate As Date?
        Public Property ProductionDate As Date?

        Public Sub New()
        End Sub

        Public Sub New(strData As String)
            Me.New(strData, True)
        End Sub

        ''' <summary>
        ''' Parses strData. Strict parsing throws FormatException on an unknown AI or short data;
        ''' otherwise parsing stops there, keeping the elements read before it.
        ''' </summary>
        Public Sub New(strData As String, blnStrict As Boolean)
            If strData.StartsWith("]") AndAlso strData.Length >= 3 Then strData = strData.Substring(3)
            Dim intIndex As Integer = 0
            Do While intIndex < strData.Length
                If strData(intIndex) = FNC1 Then
                    intIndex += 1
                    Continue Do
                End If
                Dim aiCode As GS1ApplicationIdentifier = GS1ApplicationIdentifier.Find(strData, intIndex)
                If aiCode Is Nothing Then
                    If blnStrict Then Throw New FormatException($"Unknown application identifier at position {intIndex} of '{strData}'.")
                    Exit Do
                End If
                intIndex += aiCode.Code.Length

                Dim intLength As Integer
                If aiCode.IsFixedLength Then
                    intLength = Math.Min(aiCode.MaxLength, strData.Length - intIndex)
                Else
                    Dim intEnd As Integer = strData.IndexOf(FNC1, intIndex)
                    intLength = Math.Min(If(intEnd < 0, strData.Length, intEnd) - intIndex, aiCode.MaxLength)
                End If
                If intLength < aiCode.MinLength Then
                    If blnStrict Then Throw New FormatException($"Application identifier ({aiCode.Code}) needs at least {aiCode.MinLength} characters in '{strData}'.")
                    Exit Do
                End If

                Try
                    SetElement(aiCode.Code, strData.Substring(intIndex, intLength))
                Catch ex As Exception When Not blnStrict AndAlso (TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is OverflowException)
                    Exit Do
                End Try
                intIndex += intLength
            Loop
        End Sub

        ''' <summary>The GTIN as the product's own barcode: a GTIN-14 with a leading 0 gives its EAN-13.</summary>
        Public ReadOnly Property GTINBarcode As String
            Get
                If String.IsNullOrEmpty(GTIN) Then Return Nothing
                If GTIN.Length = 14 AndAlso GTIN.StartsWith("0") Then Return GTIN.Substring(1)
                Return GTIN
            End Get
        End Property

        Private Sub SetElement(strAI As String, strValue As String)
            Select Case strAI.Substring(0, 2)
                Case "01" : GTIN = strValue
                Case "11" : ProductionDate = ParseDate(strValue)
                Case "15" : BestBeforeDate = ParseDate(strValue)
                Case "21" : SerialNo = strValue
                Case "30", "37" : Quantity = Integer.Parse(strValue, CultureInfo.InvariantCulture)
                Case "31"
                    If strAI.StartsWith("310") Then NetWeight = ParseDecimal(strValue, strAI(3))
                Case "39"
                    Select Case strAI.Substring(0, 3)
                        Case "390", "392" : AmountPayable = ParseDecimal(strValue, strAI(3))
                        Case "395" : PricePerUnitSingleMonetaryArea = ParseDecimal(strValue, strAI(3))
                    End Select
                Case "80"
                    If strAI = "8005" Then PricePerUnit = ParseDecimal(strValue, "2"c)
            End Select
        End Sub

        ''' <summary>
        ''' The element string: predefined-length elements first, then the variable ones with an
        ''' FNC1 (GS) between them, as a scanner sends it.
        ''' </summary>
        Public Function Compile() As String
            Dim lstFixed As New List(Of String)
            Dim lstVariable As New List(Of String)
            Dim AddElement = Sub(strAI As String, strValue As String)
                                 Dim aiCode = GS1ApplicationIdentifier.FromCode(strAI)
                                 If aiCode IsNot Nothing AndAlso (strValue.Length < aiCode.MinLength OrElse strValue.Length > aiCode.MaxLength) Then
                                     Throw New ArgumentException($"The value '{strValue}' does not fit application identifier ({strAI}).")
                                 End If
                                 If aiCode IsNot Nothing AndAlso aiCode.IsPredefinedLength Then lstFixed.Add(strAI & strValue) Else lstVariable.Add(strAI & strValue)
                             End Sub

            If Not String.IsNullOrEmpty(GTIN) Then AddElement("01", GTIN.PadLeft(14, "0"c))
            If ProductionDate.HasValue Then AddElement("11", ProductionDate.Value.ToString("yyMMdd", CultureInfo.InvariantCulture))
            If BestBeforeDate.HasValue Then AddElement("15", BestBeforeDate.Value.ToString("yyMMdd", CultureInfo.InvariantCulture))
            If NetWeight.HasValue Then AddElement("310" & Decimals(NetWeight.Value, 6, 5), Digits(NetWeight.Value, 6, 5, True))
            If AmountPayable.HasValue Then AddElement("392" & Decimals(AmountPayable.Value, 15, 9), Digits(AmountPayable.Value, 15, 9, False))
            If PricePerUnitSingleMonetaryArea.HasValue Then AddElement("395" & Decimals(PricePerUnitSingleMonetaryArea.Value, 6, 9), Digits(PricePerUnitSingleMonetaryArea.Value, 6, 9, True))
            If PricePerUnit.HasValue Then AddElement("8005", Math.Round(PricePerUnit.Value * 100D).ToString("000000", CultureInfo.InvariantCulture))
            If Quantity.HasValue Then AddElement("30", Quantity.Value.ToString(CultureInfo.InvariantCulture))
            If Not String.IsNullOrEmpty(SerialNo) Then AddElement("21", SerialNo)

            Return String.Concat(lstFixed) & String.Join(FNC1, lstVariable)
        End Function

        ''' <summary>
        ''' The number of decimal places for decValue: as many as it has (up to intMaxDecimals) that
        ''' still let it fit intDigits digits.
        ''' </summary>
        Private Shared Function Decimals(decValue As Decimal, intDigits As Integer, intMaxDecimals As Integer) As Integer
            If decValue < 0 Then Throw New ArgumentException("GS1 measures and amounts cannot be negative.")
            Dim intDecimals As Integer = 0
            Do While intDecimals < intMaxDecimals AndAlso decValue * Pow10(intDecimals) <> Math.Truncate(decValue * Pow10(intDecimals))
                intDecimals += 1
            Loop
            Do While intDecimals > 0 AndAlso Math.Round(decValue * Pow10(intDecimals)) >= Pow10(intDigits)
                intDecimals -= 1
            Loop
            Return intDecimals
        End Function

        ''' <summary>The digits of decValue at Decimals' places; fixed-width values are zero-padded.</summary>
        Private Shared Function Digits(decValue As Decimal, intDigits As Integer, intMaxDecimals As Integer, blnPad As Boolean) As String
            Dim decDigits As Decimal = Math.Round(decValue * Pow10(Decimals(decValue, intDigits, intMaxDecimals)))
            If decDigits >= Pow10(intDigits) Then Throw New ArgumentException($"The value {decValue} does not fit {intDigits} digits.")
            Dim strDigits As String = decDigits.ToString("0", CultureInfo.InvariantCulture)
            Return If(blnPad, strDigits.PadLeft(intDigits, "0"c), strDigits)
        End Function

        Private Shared Function Pow10(intPower As Integer) As Decimal
            Dim decResult As Decimal = 1D
            For i As Integer = 1 To intPower
                decResult *= 10D
            Next
            Return decResult
        End Function

        Private Shared Function ParseDecimal(strDigits As String, chrDecimals As Char) As Decimal
            Dim decValue As Decimal = Decimal.Parse(strDigits, NumberStyles.None, CultureInfo.InvariantCulture)
            Return decValue / Pow10(AscW(chrDecimals) - AscW("0"c))
        End Function

        ''' <summary>YYMMDD; years 00-69 are 2000-2069 and 70-99 are 1970-1999; day 00 is the month's last day.</summary>
        Private Shared Function ParseDate(strValue As String) As Date
            Dim intYear As Integer = Integer.Parse(strValue.Substring(0, 2), CultureInfo.InvariantCulture)
            intYear += If(intYear < 70, 2000, 1900)
            Dim intMonth As Integer = Integer.Parse(strValue.Substring(2, 2), CultureInfo.InvariantCulture)
            Dim intDay As Integer = Integer.Parse(strValue.Substring(4, 2), CultureInfo.InvariantCulture)
            If intDay = 0 Then intDay = Date.DaysInMonth(intYear, intMonth)
            Return New Date(intYear, intMonth, intDay)
        End Function
    End Class
End Namespace
