' Turns raw scanner text into a BarcodeData record holding the barcode, optional weight, price,
' quantity and serial data, markdown and variable-measure flags, and a resolved Product. Scans of
' 16 or more characters are parsed as EAN-128 application identifiers. Shorter scans are padded
' with a leading zero and then tried, in order, as a markdown mask, as a variable-measure mask and
' as a plain barcode, returning at the first match. ExtractBarcodeData is the mask matcher that
' both mask steps share. Product lookups go through BarcodeSearch and fall back to the configured
' misc product.
Imports Microsoft.PointOfService

Public Class BarcodeData
	''' <summary>
	''' Holds the code and price taken from one mask, plus the number of price digits, which is used
	''' to rank competing masks.
	''' </summary>
	Private Class VariableMeasureResult
		Private _Barcode As String
		Private _Price As Decimal
		Private _PriceLength As Integer
		Public ReadOnly Property Barcode As String
			Get
				Return _Barcode
			End Get
		End Property
		Public ReadOnly Property Price As Decimal
			Get
				Return _Price
			End Get
		End Property
		Public ReadOnly Property PriceLength As Integer
			Get
				Return _PriceLength
			End Get
		End Property
		Public Sub New(strBarcode As String, decPrice As Decimal, intPriceLength As Integer)
			_Barcode = strBarcode
			_Price = decPrice
			_PriceLength = intPriceLength
		End Sub
	End Class
	Public Property OriginalBarcode As String
	Public Property Weight As Decimal?
	Public Property Price As Decimal?
	Public Property Barcode As String
	Public Property Quantity As Decimal?
	Public Property SerialNumber As Long?
	Public Property PricePerUnitIncTax As Decimal?
	Public Property IsMarkDown As Boolean
	Public Property IsVariableMeasure As Boolean
	Public Property IsPercentage As Boolean
	Public Property Product As Product

	Public Shared Function DecodeBarcode(strScannerData As String, bcsSymbology As Microsoft.PointOfService.BarCodeSymbology) As BarcodeData

		Dim bdReturnData As New BarcodeData
		bdReturnData.OriginalBarcode = strScannerData
		' This first lookup from the raw scan is kept on the short-scan path when it succeeds, but
		' the EAN-128 path replaces it.
		bdReturnData.Product = BarcodeSearch.FromOriginalBarcode(strScannerData)

		If strScannerData.Length >= 16 Then
			Dim ean128 = New Valtatia.Barcoding.Parsing.EAN128(strScannerData, False)
			' A net weight of zero counts as absent, leaving Weight as Nothing rather than 0.
			bdReturnData.Weight = If(ean128.NetWeight = 0, CType(Nothing, Decimal?), ean128.NetWeight)
			bdReturnData.Price = ean128.AmountPayable
			bdReturnData.Barcode = ean128.GTINBarcode
			bdReturnData.Quantity = ean128.Quantity
			Dim longOutput As Long
			' Serial numbers that are not numeric, or that overflow Long, are dropped.
			If ean128.SerialNo IsNot Nothing AndAlso Long.TryParse(ean128.SerialNo, longOutput) Then
				bdReturnData.SerialNumber = longOutput
			End If
			' The single-monetary-area per-unit price is preferred, and the plain per-unit price
			' is used when it is Nothing.
			bdReturnData.PricePerUnitIncTax = If(ean128.PricePerUnitSingleMonetaryArea, ean128.PricePerUnit)

			' When the GTIN matches a variable-measure mask, the Barcode, Product and flag come
			' from the mask, and every price, including the mask price, is cleared.
			If Config.EnableVariableCodeExtractOnGTIN AndAlso DecodeVariableMeasure(ean128.GTIN, bdReturnData) Then
				' Variable measure
				bdReturnData.Price = Nothing
				bdReturnData.PricePerUnitIncTax = Nothing
			Else
				' Otherwise the lookup restarts from the GTIN barcode, then tries the extracted
				' barcode, then the misc product, which can still be Nothing.
				bdReturnData.Product = BarcodeSearch.FromOriginalBarcode(ean128.GTINBarcode)
				If bdReturnData.Product Is Nothing Then
					bdReturnData.Product = BarcodeSearch.FromExtractedBarcode(bdReturnData.Barcode)
					If bdReturnData.Product Is Nothing Then
						bdReturnData.Product = BarcodeSearch.FromMiscProduct
					End If
				End If
			End If

        Else

            'temporary for IXVOTRA
            If Config.Customization = "IXVOTRA" Then
                ' Under this customization, these exact scans become fixed negative-price
                ' markdowns and skip all other decoding. Product stays whatever the raw-scan
                ' lookup found.
                If strScannerData = "91500502" Then
                    bdReturnData.Barcode = strScannerData
                    bdReturnData.Price = -0.5
                    bdReturnData.IsMarkDown = True
                    bdReturnData.IsPercentage = False

                    Return bdReturnData
                End If

                If strScannerData = "90301001" Then
                    bdReturnData.Barcode = strScannerData
                    bdReturnData.Price = -1
                    bdReturnData.IsMarkDown = True
                    bdReturnData.IsPercentage = False

                    Return bdReturnData
                End If

                If strScannerData = "90301025" Then
                    bdReturnData.Barcode = strScannerData
                    bdReturnData.Price = -2
                    bdReturnData.IsMarkDown = True
                    bdReturnData.IsPercentage = False

                    Return bdReturnData
                End If
            End If


            ' This makes 12-digit reads 13 digits long, so "123456789012" becomes "0123456789012".
            ' An 11-digit UPC-A or unknown read only reaches 12.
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

            ' Markdown masks are tried first, so a scan that matches both kinds is treated as a
            ' markdown.
            If DecodeMarkdown(strScannerData, bdReturnData) Then
				Return bdReturnData
			End If
			If DecodeVariableMeasure(strScannerData, bdReturnData) Then
				Return bdReturnData
			End If

			' The padding zero is removed again for the stored barcode, but a real 13-digit code
			' starting with 0 loses its zero too.
			If strScannerData.Length = 13 AndAlso strScannerData.StartsWith("0") Then
				bdReturnData.Barcode = strScannerData.Substring(1)
			Else
				bdReturnData.Barcode = strScannerData
			End If
			If bdReturnData.Product Is Nothing Then
				bdReturnData.Product = BarcodeSearch.FromExtractedBarcode(bdReturnData.Barcode)
				If bdReturnData.Product Is Nothing Then
					bdReturnData.Product = BarcodeSearch.FromMiscProduct
				End If
			End If
		End If

		Return bdReturnData

	End Function

	Private Shared Function DecodeMarkdown(strScannerData As String, bdOutput As BarcodeData) As Boolean
		' The fixed-amount mask is tried before the percentage mask, and both negate the price.
		' Unlike the variable-measure step, no product lookup happens here.
		Dim vmr = ExtractBarcodeData(strScannerData, Config.MarkdownBarcodeFormat.Trim)
		If vmr IsNot Nothing Then
			bdOutput.Barcode = vmr.Barcode
			bdOutput.Price = -vmr.Price
			bdOutput.IsMarkDown = True
			bdOutput.IsPercentage = False
			Return True
		End If
		vmr = ExtractBarcodeData(strScannerData, Config.MarkdownPercentageBarcodeFormat.Trim)
		If vmr IsNot Nothing Then
			bdOutput.Barcode = vmr.Barcode
			bdOutput.Price = -vmr.Price
			bdOutput.IsMarkDown = True
			bdOutput.IsPercentage = True
			Return True
		End If

		Return False
	End Function

	''' <summary>
	''' Only the first result whose code resolves to a product is used. It also sets Product, and
	''' False is returned when no result resolves.
	''' </summary>
	Private Shared Function DecodeVariableMeasure(strScannerData As String, ByRef bdOutput As BarcodeData) As Boolean
		Dim results As New List(Of VariableMeasureResult)
		For Each format As DbPcsPosBarcodeFormat In DbPcsPosBarcodeFormat.MatchingFormats(strScannerData)
			Dim vmr = ExtractBarcodeData(strScannerData, format.DataFormat)
			If vmr IsNot Nothing Then results.Add(vmr)
		Next
		' Several matching formats can produce a barcode for the same scan, some of them padding
		' the price with filler digits (e.g. "2###AAAAAPPP##"). The lower the number of price /
		' filler digits, the higher the priority for decode (i.e. the user is more likely to use
		' a format with no filler / dummy data), so the results are sorted by ascending price length.
		results.Sort(Function(l, r) l.PriceLength.CompareTo(r.PriceLength))
		For Each vmr In results
			Dim prodFound = BarcodeSearch.FromExtractedBarcode(vmr.Barcode)
			If prodFound IsNot Nothing Then
				bdOutput.Barcode = vmr.Barcode
				bdOutput.Price = vmr.Price
				bdOutput.IsVariableMeasure = True
				bdOutput.Product = prodFound
				Return True
			End If
		Next

		Return False
	End Function

	Private Shared Function ExtractBarcodeData(strScannerData As String, strFormat As String) As VariableMeasureResult
		Dim strProductID As String = ""
		Dim strProductVM As String = ""
		Dim strProductPrice As String = ""
		Dim strVariableMeasure As String = ""
		Dim strFixedCode As String = ""

		' The mask must have the same length as the scan, and each mask character classifies the
		' scan character at the same index. A digit in the mask must match the scan, an X is
		' skipped, and any other unlisted mask character is copied into the fixed code without
		' being checked.
		If strScannerData.Length = strFormat.Length Then
			For X = 0 To strScannerData.Length - 1
				If strFormat(X) = "A"c Then
					strProductID &= strScannerData(X)
				ElseIf strFormat(X) = "V"c Then
					strProductVM &= strScannerData(X)
				ElseIf strFormat(X) = "P"c Then
					strProductPrice &= strScannerData(X)
				ElseIf strFormat(X) = "C"c Then
					strVariableMeasure &= strScannerData(X)
				ElseIf strFormat(X) >= "0"c AndAlso strFormat(X) <= "9"c Then
					If strScannerData(X) <> strFormat(X) Then Return Nothing
					strFixedCode &= strFormat(X)
				ElseIf strFormat(X) = "X"c Then
					' Ignore this character (filler/dummy)
				Else
					strFixedCode &= strFormat(X)
				End If
			Next
			' For example, mask "20AAAAAPPPPPX" with scan "2012345001507" gives fixed code "20",
			' ID "12345" and price digits "00150". The result has code "2012345", price 1.50 and
			' length 5. The fixed code always comes before the ID, whatever their order in the
			' mask.
			If (strFixedCode.Length + strProductID.Length) > 0 AndAlso strProductPrice.Length > 0 Then
				Dim decOutput As Decimal
				' Price digits are always read as hundredths, and text that does not parse gives
				' Nothing.
				If Decimal.TryParse(strProductPrice, decOutput) Then
					Return New VariableMeasureResult(strFixedCode & strProductID, decOutput / 100, strProductPrice.Length)
				End If
			End If
		End If

		Return Nothing
	End Function
End Class
