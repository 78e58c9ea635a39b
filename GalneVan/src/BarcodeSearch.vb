''' <summary>
''' Resolves codes against the local catalogue cache, trying trimmed variants until one hits.
''' </summary>
Public Class BarcodeSearch

	''' <summary>
	''' Tries the code as is, without its last (check) digit, then without a leading 0, then without
	''' both. For "0012345678905": "0012345678905", "001234567890", "012345678905", "01234567890".
	''' The first hit wins.
	''' </summary>
	Public Shared Function FromOriginalBarcode(strOriginalBarcode As String) As Product
		Dim prodOutput As Product = Nothing
		If prodOutput Is Nothing Then prodOutput = GetProduct(strOriginalBarcode) ' Original value
		If prodOutput Is Nothing Then prodOutput = GetProduct(strOriginalBarcode.Substring(0, strOriginalBarcode.Length - 1)) ' Minus the checksum digit
		If prodOutput Is Nothing AndAlso strOriginalBarcode.StartsWith("0") Then prodOutput = GetProduct(strOriginalBarcode.Substring(1, strOriginalBarcode.Length - 1)) ' Minus the starting 0 usually added to extracted UPC to check EAN-13
		If prodOutput Is Nothing AndAlso strOriginalBarcode.StartsWith("0") Then prodOutput = GetProduct(strOriginalBarcode.Substring(1, strOriginalBarcode.Length - 2)) ' Minus the starting 0 usually added to extracted UPC to check EAN-13, minus checksum digit
		Return prodOutput
	End Function

	''' <summary>
	''' Null or empty input returns Nothing. A 14-digit GTIN is also tried without its leading
	''' indicator digit, with and without the check digit.
	''' </summary>
	Public Shared Function FromExtractedBarcode(strBarcode As String) As Product
		Dim prodOutput As Product = Nothing
		If prodOutput Is Nothing AndAlso Not String.IsNullOrEmpty(strBarcode) Then prodOutput = GetProduct(strBarcode) ' Original value
		If prodOutput Is Nothing AndAlso Not String.IsNullOrEmpty(strBarcode) AndAlso strBarcode.Length = 14 Then prodOutput = GetProduct(strBarcode.Substring(1, strBarcode.Length - 1)) ' Scan GTIN instead of GTIN Barcode
		If prodOutput Is Nothing AndAlso Not String.IsNullOrEmpty(strBarcode) AndAlso strBarcode.Length = 14 Then prodOutput = GetProduct(strBarcode.Substring(1, strBarcode.Length - 2)) ' Scan GTIN instead of GTIN Barcode, minus checksum digit
		If prodOutput Is Nothing AndAlso Not String.IsNullOrEmpty(strBarcode) Then prodOutput = GetProduct(strBarcode.Substring(0, strBarcode.Length - 1)) ' Minus the checksum digit because extracted barcode needs that due to additional 0 sa start for checksum check
		If prodOutput Is Nothing AndAlso Not String.IsNullOrEmpty(strBarcode) AndAlso strBarcode.StartsWith("0") Then prodOutput = GetProduct(strBarcode.Substring(1, strBarcode.Length - 1)) ' Minus the starting 0 usually added to extracted UPC to check EAN-13
		If prodOutput Is Nothing AndAlso Not String.IsNullOrEmpty(strBarcode) AndAlso strBarcode.StartsWith("0") Then prodOutput = GetProduct(strBarcode.Substring(1, strBarcode.Length - 2)) ' Minus the starting 0 usually added to extracted UPC to check EAN-13, minus checksum digit
		' Drops the two leading characters when both are "0".
		If prodOutput Is Nothing AndAlso Not String.IsNullOrEmpty(strBarcode) AndAlso strBarcode.StartsWith("00") Then prodOutput = GetProduct(strBarcode.Substring(2, strBarcode.Length - 2)) ' Minus the starting 0 usually added to extracted UPC to check EAN-13, minus checksum digit
		If prodOutput Is Nothing AndAlso Not String.IsNullOrEmpty(strBarcode) AndAlso strBarcode.StartsWith("00") Then prodOutput = GetProduct(strBarcode.Substring(2, strBarcode.Length - 3)) ' Minus the starting 0 usually added to extracted UPC to check EAN-13, minus checksum digit
		Return prodOutput
	End Function

	''' <summary>
	''' Returns Nothing unless misc fallback is enabled, so the caller sees the scan as not found.
	''' </summary>
	Public Shared Function FromMiscProduct() As Product
		If Config.ProductNotFoundAsMisc Then
			Return GetProduct(Config.MiscProductCode)
		Else
			Return Nothing
		End If
	End Function

	Public Shared Function GetDefaultSaleAccountProduct() As Product
		Return GetProductInfoBarcode(Config.DefaultSaleAccountProduct)
	End Function


	''' <summary>
	''' For 12 or 13 characters the check digit is also dropped. Barcodes are tried before the PLU
	''' code here, the reverse of GetProduct.
	''' </summary>
	Public Shared Function FromProductMenuEntry(strEntry As String) As Product
		Dim prodOutput As Product
		If strEntry.Length = 13 Then
			prodOutput = GetProductInfoBarcode(strEntry)
			If prodOutput Is Nothing Then prodOutput = GetProductInfoBarcode(strEntry.Substring(0, strEntry.Length - 1))
		ElseIf strEntry.Length = 12 Then
			prodOutput = GetProductInfoBarcode(strEntry)
			If prodOutput Is Nothing Then prodOutput = GetProductInfoBarcode(strEntry.Substring(0, strEntry.Length - 1))
		Else
			prodOutput = GetProductInfoBarcode(strEntry)
		End If
		If prodOutput Is Nothing Then prodOutput = GetProductInfo(strEntry)
		Return prodOutput
	End Function

	Public Shared Function FromKeypadEntry(strValue As String) As Product
		Dim prodOutput As Product
		If strValue.Length = 13 Then
			prodOutput = GetProductInfoBarcode(strValue)
			If prodOutput Is Nothing Then prodOutput = GetProductInfoBarcode(strValue.Substring(0, strValue.Length - 1))
		ElseIf strValue.Length = 12 Then
			prodOutput = GetProductInfoBarcode(strValue)
			If prodOutput Is Nothing Then prodOutput = GetProductInfoBarcode(strValue.Substring(0, strValue.Length - 1))
		Else
			prodOutput = GetProductInfoBarcode(strValue)
		End If
		If prodOutput Is Nothing Then prodOutput = GetProductInfo(strValue)
		Return prodOutput
	End Function

	''' <summary>
	''' Order is PLU, barcode, numeric barcode without leading zeros ("000123" becomes "123"), then
	''' customer code. Lines go into the log only when one is passed.
	''' </summary>
	Private Shared Function GetProduct(strCode As String, Optional lstDebugLog As List(Of String) = Nothing) As Product
		Dim prdOutput As Product = GetProductInfo(strCode)
		If lstDebugLog IsNot Nothing Then lstDebugLog.Add(If(prdOutput IsNot Nothing, "Found", "Not found") & ": PLU=" & strCode)
		If prdOutput Is Nothing Then
			prdOutput = GetProductInfoBarcode(strCode)
			If lstDebugLog IsNot Nothing Then lstDebugLog.Add(If(prdOutput IsNot Nothing, "Found", "Not found") & ": Barcode=" & strCode)
		End If
		Dim longOutput As Long
		If prdOutput Is Nothing AndAlso Long.TryParse(strCode, longOutput) Then
			prdOutput = GetProductInfoBarcode(longOutput.ToString) ' Try check int value (may have leading zeros as string)
			If lstDebugLog IsNot Nothing Then lstDebugLog.Add(If(prdOutput IsNot Nothing, "Found", "Not found") & ": BarcodeLong=" & longOutput.ToString)
		End If
		If prdOutput Is Nothing Then
			prdOutput = GetProductInfoCustCode(strCode)
			If lstDebugLog IsNot Nothing Then lstDebugLog.Add(If(prdOutput IsNot Nothing, "Found", "Not found") & ": CustCode=" & strCode)
		End If
		Return prdOutput
	End Function

	Private Shared Function GetProductInfo(strProductPLU As String) As Product
		If Cache.ProductsByCode.ContainsKey(strProductPLU) Then
			Return Cache.ProductsByCode(strProductPLU)
		Else
			Return Nothing
		End If
	End Function

	Private Shared Function GetProductInfoBarcode(strProductBarcode As String) As Product
		If Cache.BarcodeToProductCode.ContainsKey(strProductBarcode) Then
			Return GetProductInfo(Cache.BarcodeToProductCode(strProductBarcode))
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' A linear scan of every cached product and the last resort in GetProduct; the first match
	''' wins if several products share a customer code.
	''' </summary>
	Private Shared Function GetProductInfoCustCode(strProductCustCode As String) As Product
		For Each p In Cache.Products
			If (p.CustCode IsNot Nothing) AndAlso (p.CustCode = strProductCustCode) Then Return p
		Next
		Return Nothing
	End Function

End Class
