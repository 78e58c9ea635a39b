' Turns raw scanner text and its symbology into a BarcodeData record with the lookup code and any
' price, weight, quantity, serial or markdown details. DecodeBarcode sends GS1-type symbologies,
' and scans of 16 or more characters, through the EAN128 parser. Shorter scans of other
' symbologies jump to the NonGS1 label, where fixed markdown codes, configured markdown and
' variable-measure masks, and EAN-13 prefix rules are tried in that order. Both mask-based
' decoders rely on ExctractBarcodeData, which returns an item code and a price in hundredths.
' Every return path sets OriginalBarcode to the unmodified scan.
Imports GalneVan.clsDbPosBarcodeFormats
Imports GalneVan.clsDbProducts
Imports Valtatia.Barcoding.Parsing
Imports System.Math
Imports Microsoft.PointOfService


Module modBarcodeLogic
    ''' <summary>
    ''' A structure, so DecodeVariableMeasure and DecodeMarkdown take it ByRef to fill fields in the
    ''' caller's copy.
    ''' </summary>
    Public Structure BarcodeData
        Dim OriginalBarcode As String
        Dim Weight As Decimal?
        Dim Price As Decimal?
        Dim Barcode As String
        Dim Quantity As Decimal?
        Dim SerialNumber As Long?
        Dim PricePerUnitIncTax As Decimal?
        Dim IsMarkDown As Boolean
        Dim IsVariableMeasure As Boolean
        Dim IsPercentage As Boolean
        Dim IsPriceContainedMarkdown As Boolean
        Dim PriceContainedMarkdownTotal As Decimal
    End Structure
    Public Function DecodeBarcode(strScannerData As String, bcsSymbology As BarCodeSymbology) As BarcodeData
        Dim bdOutput As New BarcodeData
        ' Keeps the untouched scan, because strScannerData may be zero-padded further down.
        Dim strBarcodeData As String = strScannerData

        'EAN128 / GS1 / DATABAR Lookups
        Select Case bcsSymbology
            ' GS1 symbologies go to GS1 parsing whatever their length; other symbologies need at
            ' least 16 characters.
            Case BarCodeSymbology.Ean128, BarCodeSymbology.Gs1DataBarExpanded, BarCodeSymbology.Gs1DataBarExpandedStacked
            Case Else
                If strScannerData.Length < 16 Then GoTo NonGS1
        End Select

        'Detect Markdown Barcodes by their prefix. This is a custom definition to differentiate
        'from a standard Packaged Product barcodes. This format is MD<EAN13> which makes the barcodes
        'to be 20 characters in length.
        If modGlobals.Config.EnableSeasonsMarkdownBarcode AndAlso strScannerData.Length = 20 AndAlso strScannerData.StartsWith("MD") Then
            ' Only OriginalBarcode is set here, so Barcode and Price stay Nothing for these
            ' markdown scans.
            bdOutput.OriginalBarcode = strBarcodeData
            Return (bdOutput)
        End If

        Dim ean128barcode = New EAN128(strScannerData)

        ' A missing or zero net weight becomes Nothing, so the item is not reported as weighed.
        bdOutput.Weight = If(ean128barcode.NetWeight Is Nothing OrElse ean128barcode.NetWeight = 0, Nothing, ean128barcode.NetWeight)
        bdOutput.Price = ean128barcode.AmountPayable
        bdOutput.Barcode = ean128barcode.GTINBarcode
        bdOutput.Quantity = ean128barcode.Quantity
        Dim serialNumber As Long
        ' SerialNumber is set only when the serial is numeric and fits in a Long; otherwise it
        ' stays Nothing.
        If ean128barcode.SerialNo IsNot Nothing AndAlso Long.TryParse(ean128barcode.SerialNo, serialNumber) Then bdOutput.SerialNumber = serialNumber
        ' The single-monetary-area unit price takes precedence, and PricePerUnit is used only when
        ' that price is Nothing.
        bdOutput.PricePerUnitIncTax = If(ean128barcode.PricePerUnitSingleMonetaryArea, ean128barcode.PricePerUnit)

        'No AI: 23 (4101) support yet.
        If modGlobals.Config.EnableVariableCodeExtractOnGTIN Then
            Dim varPart As String = Nothing
            ' This overload returns only the item code taken from the GTIN and discards the
            ' extracted price.
            If DecodeVariableMeasure(ean128barcode.GTIN, varPart) Then
                bdOutput.Barcode = varPart
            End If
        End If

        bdOutput.OriginalBarcode = strBarcodeData
        Return bdOutput

NonGS1:

        'Special cases: fixed markdown barcodes for this customization
        If modGlobals.Config.Customization = "MPC" Then
            ' Each fixed code returns its own negative Price as a non-percentage markdown, with
            ' Barcode equal to the scan.
            If strScannerData = "91500502" Then
                bdOutput.Barcode = strScannerData
                bdOutput.Price = -0.5
                bdOutput.IsMarkDown = True
                bdOutput.IsPercentage = False
                bdOutput.OriginalBarcode = strBarcodeData
                Return (bdOutput)
            End If

            If strScannerData = "90301001" Then
                bdOutput.Barcode = strScannerData
                bdOutput.Price = -1
                bdOutput.IsMarkDown = True
                bdOutput.IsPercentage = False
                bdOutput.OriginalBarcode = strBarcodeData
                Return (bdOutput)
            End If

            If strScannerData = "90301025" Then
                bdOutput.Barcode = strScannerData
                bdOutput.Price = -2
                bdOutput.IsMarkDown = True
                bdOutput.IsPercentage = False
                bdOutput.OriginalBarcode = strBarcodeData
                Return (bdOutput)
            End If
        End If

        If modGlobals.Config.FullyCustomVariableMeasureBarcodeLogic Then

            ' A leading zero is added to 12-digit EAN-13 scans and to 11- or 12-digit UPC-A or
            ' Unknown scans, so that they match 13-character masks. For example, "012345678905"
            ' becomes "0012345678905".
            If bcsSymbology = BarCodeSymbology.EanJan13 And strScannerData.Length = 12 Then
                strScannerData = "0" & strScannerData
            ElseIf bcsSymbology = BarCodeSymbology.Upca And strScannerData.Length = 12 Then
                strScannerData = "0" & strScannerData
            ElseIf bcsSymbology = BarCodeSymbology.Upca And strScannerData.Length = 11 Then
                strScannerData = "0" & strScannerData
            ElseIf bcsSymbology = BarCodeSymbology.Unknown And strScannerData.Length = 12 Then
                strScannerData = "0" & strScannerData
            ElseIf bcsSymbology = BarCodeSymbology.Unknown And strScannerData.Length = 11 Then
                strScannerData = "0" & strScannerData
            End If

            ' Markdown masks are tried first, so a scan that fits both kinds of mask is treated as
            ' a markdown.
            If DecodeMarkdown(strScannerData, bdOutput) Then
                bdOutput.OriginalBarcode = strBarcodeData
                Return (bdOutput)
            ElseIf DecodeVariableMeasure(strScannerData, bdOutput) Then
                bdOutput.OriginalBarcode = strBarcodeData
                Return (bdOutput)
            End If

        ElseIf bcsSymbology = BarCodeSymbology.EanJan13 Then
            Select Case strScannerData.Substring(0, 2)
                Case "02", "03", "20", "21", "23", "25", "26", "27"
                    ' If no configured format matches, control falls through to the generic
                    ' handling below.
                    If DecodeVariableMeasure(strScannerData, bdOutput) Then
                        bdOutput.OriginalBarcode = strBarcodeData
                        Return (bdOutput)
                    End If
                ' Characters 0–6 form the item code and characters 7–11 give the price in
                ' hundredths. For example, "2212345001995" gives Barcode "2212345" and Price 1.99.
                Case "22", "24", "28", "29"
                    'Price Variable Measure
                    bdOutput.Barcode = strScannerData.Substring(0, 7)
                    bdOutput.Price = Decimal.Parse(strScannerData.Substring(7, 5)) / 100
                    bdOutput.IsVariableMeasure = True
                    bdOutput.OriginalBarcode = strBarcodeData
                    Return (bdOutput)
            End Select

        End If

        ' The leading zero is dropped from 13-character codes, so "0012345678905" is looked up as
        ' "012345678905".
        If strScannerData.Length = 13 AndAlso strScannerData.StartsWith("0") Then
            bdOutput.Barcode = strScannerData.Substring(1)
        Else
            bdOutput.Barcode = strScannerData
        End If

        bdOutput.OriginalBarcode = strBarcodeData
        Return (bdOutput)

    End Function

    ''' <summary>
    ''' The format row is found by GetBarcodeFormat. The False result covers two cases: no matching
    ''' format, or a scan that does not fit that format's mask.
    ''' </summary>
    Private Function DecodeVariableMeasure(strScannerData As String, ByRef strBarcode As String) As Boolean
        Dim decPrice As Decimal

        Dim drBarcodeFormat As clsDrPosBarcodeFormats = GetBarcodeFormat(strScannerData)
        If drBarcodeFormat IsNot Nothing Then
            Return ExctractBarcodeData(strScannerData, drBarcodeFormat.DataFormat, strBarcode, decPrice)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Leaves bdOutput unchanged when it returns False, because fields are written only after a
    ''' successful extraction.
    ''' </summary>
    Private Function DecodeVariableMeasure(strScannerData As String, ByRef bdOutput As BarcodeData) As Boolean
        Dim strBarcode As String = Nothing
        Dim decPrice As Decimal

        Dim drBarcodeFormat As clsDrPosBarcodeFormats = GetBarcodeFormat(strScannerData)
        If drBarcodeFormat IsNot Nothing Then
            If ExctractBarcodeData(strScannerData, drBarcodeFormat.DataFormat, strBarcode, decPrice) Then
                bdOutput.Barcode = strBarcode
                bdOutput.Price = decPrice
                bdOutput.IsVariableMeasure = True
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The fixed-amount mask is tried before the percentage mask. In both cases the extracted price
    ''' is negated, so price digits "1000" give Price -10.
    ''' </summary>
    Private Function DecodeMarkdown(strScannerData As String, ByRef bdOutput As BarcodeData) As Boolean
        Dim strBarcode As String = Nothing
        Dim decPrice As Decimal

        If ExctractBarcodeData(strScannerData, modGlobals.Config.MarkdownBarcodeFormat.Trim, strBarcode, decPrice) Then
            bdOutput.Barcode = strBarcode
            bdOutput.Price = decPrice * -1
            bdOutput.IsMarkDown = True
            bdOutput.IsPercentage = False
            Return True
        ElseIf ExctractBarcodeData(strScannerData, modGlobals.Config.MarkdownPercentageBarcodeFormat.Trim, strBarcode, decPrice) Then
            bdOutput.Barcode = strBarcode
            bdOutput.Price = decPrice * -1
            bdOutput.IsMarkDown = True
            bdOutput.IsPercentage = True
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The scan is matched character by character against a mask of the same length. A characters
    ''' go to the code, P characters to the price, and digit characters must match the scan exactly.
    ''' X characters are ignored. Any other mask character is copied from the mask into the code
    ''' without looking at the scan.
    ''' </summary>
    Private Function ExctractBarcodeData(strScannerData As String, strFormat As String, ByRef strBarcode As String, ByRef decPrice As Decimal) As Boolean
        Dim i As Integer

        Dim strVariableCodeData As String = ""
        Dim strCustomerData As String = ""
        Dim strPriceData As String = ""
        Dim strCheckDigit As String = ""
        Dim strFixedDigits As String = ""

        If strScannerData.Length = strFormat.Length Then
            For i = 0 To strScannerData.Length - 1
                Select Case strFormat(i)
                    Case "A"
                        strVariableCodeData += strScannerData.Chars(i)
                    Case "V"
                        strCustomerData += strScannerData.Chars(i)
                    Case "P"
                        strPriceData += strScannerData.Chars(i)
                    Case "C"
                        strCheckDigit += strScannerData.Chars(i)
                    ' A mismatch on a fixed digit rejects the mask straight away, before
                    ' strBarcode or decPrice are touched.
                    Case "0" To "9"
                        If strScannerData.Chars(i) = strFormat.Chars(i) Then
                            strFixedDigits += strFormat.Chars(i)
                        Else
                            Return False
                        End If
                    Case "X"
                        'skip this character does not matter
                    Case Else
                        ' The mask's own character is appended here, not the scanned one.
                        strFixedDigits += strFormat.Chars(i)
                End Select
            Next

            ' All fixed characters come before the A characters in the result, whatever their
            ' positions. For example, with mask "21AAAAAPPPPPC", scan "2112345012348" gives code
            ' "2112345" and price 12.34.
            If strFixedDigits.Length + strVariableCodeData.Length > 0 AndAlso strPriceData.Length > 0 Then
                strBarcode = strFixedDigits + strVariableCodeData
                ' Non-numeric characters in P positions make Decimal.Parse throw instead of
                ' returning False.
                decPrice = Decimal.Parse(strPriceData) / 100
                Return True
            End If
        End If

        ' A length mismatch, or a mask with no code or no price characters, leaves both ByRef
        ' outputs unchanged.
        Return False

    End Function

End Module
