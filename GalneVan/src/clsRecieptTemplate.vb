' Builds XML "docket" documents from sales, shifts, safe drops and cash deposits, then runs them
' through a stylesheet compiled from a stored receipt template to produce the text lines to print.
' A caller constructs the object with a template name or raw XSLT text, sets ReceiptWidthChars,
' OperatorCode, OperatorName, WeightDecimalPlaces and ConnectionString, calls one of the
' Get...Data methods to build the input, and passes the result to ProcessTemplate. Each Get...Data
' method attaches children made by private Build... helpers in a fixed order, and each
' Get...DataSample method builds the same element names from fixed values. The compiled transform
' and the receipt options table are set once at construction and shared by every later call.
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl
Imports GalneVan.clsDbPosPaymentsTransaction
Imports System.Net

Public Class clsRecieptTemplate

#Region " Member variables "

	''' <summary>
	''' Compiled from the template's XSLT in every constructor path, then reused by each
	''' ProcessTemplate call without being reloaded.
	''' </summary>
	Private m_xctTranslator As XslCompiledTransform
	''' <summary>
	''' Rows with ReceiptOptionName and ReceiptOptionValue columns. BuildOptionsElement turns each
	''' row into an options/value element, so every path that sets this table must supply both
	''' columns.
	''' </summary>
	Private m_dtReceiptOptions As DataTable

	Private Class ShiftTotals
		Public ReadOnly Property GrossSales As Decimal
		Public ReadOnly Property NetSales As Decimal
		Public ReadOnly Property DiscountsTotalInc As Decimal
		Public ReadOnly Property SurchargesTotalInc As Decimal
		Public ReadOnly Property RefundsTotalInc As Decimal
		Public ReadOnly Property RoundingTotal As Decimal
	End Class

#End Region

#Region " Properties "
	''' <summary>
	''' Characters per printed line. It is passed to the stylesheet as DocumentWidth and to the text
	''' extension object, and stays 43 until a caller sets another value.
	''' </summary>
	Public Property ReceiptWidthChars() As Integer = 43
	''' <summary>
	''' OperatorCode and OperatorName are written into every printproperties element, so they must
	''' be set before any Get...Data or Get...DataSample call.
	''' </summary>
	Public Property OperatorCode As Integer
	Public Property OperatorName As String
	''' <summary>
	''' Only handed to the text extension object in ProcessTemplate; nothing else in this class
	''' reads it.
	''' </summary>
	Public Property WeightDecimalPlaces As Integer
	''' <summary>
	''' Opens connections in BuildConfigElement and in both denomination builders. Every Get...Data
	''' and Get...DataSample method calls BuildConfigElement, so this must be set before any of
	''' them, including the sample methods.
	''' </summary>
	Public Property ConnectionString As String

#End Region

#Region " Object construction "
	''' <summary>
	''' Leaves both fields empty. Only CreateFromXsltString calls it, and that method fills both
	''' fields itself.
	''' </summary>
	Private Sub New()
	End Sub

	''' <summary>
	''' Reads the template row and its option rows by receipt name, then compiles the row's
	''' ReceiptXslt text.
	''' </summary>
	Public Sub New(ByVal strReceiptName As String)
		Dim drReceiptTemplate As DataRow = clsDbPosReceipts.GetDataRow(New SqlClient.SqlParameter("@ReceiptName", strReceiptName))
		' The options are loaded with the same name parameter as the template, so the options
		' table belongs to this template.
		m_dtReceiptOptions = clsDbPosReceiptOptions.GetDataTable(New SqlClient.SqlParameter("@ReceiptName", strReceiptName))
		' The stylesheet is parsed from the in-memory column text through a StringReader, so no
		' file is read.
		Using srXslt As StringReader = New StringReader(CStr(drReceiptTemplate("ReceiptXslt")))
			Using xr As XmlTextReader = New XmlTextReader(srXslt)
				' With no resolver on the reader, external references in the template text are not
				' fetched while it is parsed.
				xr.XmlResolver = Nothing
				m_xctTranslator = New XslCompiledTransform()
				' TrustedXslt enables the document() function and embedded script blocks for this
				' template. The Nothing resolver passed to Load means xsl:import and xsl:include
				' targets are not resolved.
				m_xctTranslator.Load(xr, XsltSettings.TrustedXslt, Nothing)
			End Using
		End Using
	End Sub

	''' <summary>
	''' Works like the single-argument constructor, except that the options come from the caller's
	''' table. That table must carry the ReceiptOptionName and ReceiptOptionValue columns that
	''' BuildOptionsElement reads.
	''' </summary>
	Public Sub New(ByVal strReceiptName As String, ByVal dtReceiptOptions As DataTable)
		Dim drReceiptTemplate As DataRow = clsDbPosReceipts.GetDataRow(New SqlClient.SqlParameter("@ReceiptName", strReceiptName))
		m_dtReceiptOptions = dtReceiptOptions
		Using srXslt As StringReader = New StringReader(CStr(drReceiptTemplate("ReceiptXslt")))
			Using xr As XmlTextReader = New XmlTextReader(srXslt)
				xr.XmlResolver = Nothing
				m_xctTranslator = New XslCompiledTransform()
				m_xctTranslator.Load(xr, XsltSettings.TrustedXslt, Nothing)
			End Using
		End Using
	End Sub

	''' <summary>
	''' Builds a template from raw XSLT text and an in-memory option set, without reading the
	''' receipts table. Each dictionary key becomes one option row, so option names are unique here.
	''' An empty dictionary gives an options element with no children.
	''' </summary>
	Public Shared Function CreateFromXsltString(ByVal strXslt As String, ByVal dicOptions As Dictionary(Of String, Boolean)) As clsRecieptTemplate
		Dim retVal As clsRecieptTemplate = New clsRecieptTemplate

		' The column names and types match what the database-backed constructors supply, so
		' BuildOptionsElement reads all three sources the same way.
		retVal.m_dtReceiptOptions = New DataTable()
		retVal.m_dtReceiptOptions.Columns.Add("ReceiptOptionName", GetType(String))
		retVal.m_dtReceiptOptions.Columns.Add("ReceiptOptionValue", GetType(Boolean))
		For Each kvp As KeyValuePair(Of String, Boolean) In dicOptions
			Dim drReceiptOptions As DataRow = retVal.m_dtReceiptOptions.NewRow
			drReceiptOptions("ReceiptOptionName") = kvp.Key
			drReceiptOptions("ReceiptOptionValue") = kvp.Value
			retVal.m_dtReceiptOptions.Rows.Add(drReceiptOptions)
		Next

		Using srXslt As StringReader = New StringReader(strXslt)
			Using xtrReader As XmlTextReader = New XmlTextReader(srXslt)
				xtrReader.XmlResolver = Nothing
				retVal.m_xctTranslator = New XslCompiledTransform()
				retVal.m_xctTranslator.Load(xtrReader, XsltSettings.TrustedXslt, Nothing)
			End Using
		End Using

		' The instance is returned with OperatorCode, OperatorName and ConnectionString still
		' unset; the caller assigns them as with the other constructors.
		Return retVal
	End Function

#End Region

#Region " Public methods "

	''' <summary>
	''' Serialises the input to UTF-8 bytes, reads them back as the transform input, transforms into
	''' a second UTF-8 buffer, decodes that to a string and splits it into one entry per printed
	''' line. Example: output text "A&amp;amp;B" CR LF "C" decodes to "A&amp;B" CR LF "C", loses its
	''' LF, and splits into "A&amp;B" and "C".
	''' </summary>
	Public Function ProcessTemplate(ByVal xdInput As XmlDocument,
									ByVal blnReprint As Boolean) As List(Of String)
		' Returned empty when xdInput is Nothing; the stylesheet is not run at all in that case.
		Dim lstRet As List(Of String) = New List(Of String)

		If Not xdInput Is Nothing Then
			Dim strDocument As String
			' The parameters are bound with empty namespace URIs, so the stylesheet must declare
			' top-level xsl:param elements named DocumentWidth and Reprint. Reprint arrives as a
			' boolean. A new extension object is created on every call with the current width and
			' weight decimal places.
			Dim xslArgs As XsltArgumentList = New XsltArgumentList()

			'Add receipt line-width parameter
			xslArgs.AddParam("DocumentWidth", "", ReceiptWidthChars)

			'Add reprint flag parameter
			xslArgs.AddParam("Reprint", "", blnReprint)

			'Add extension object (enables string handling for the text-extension functions)
			xslArgs.AddExtensionObject("urn:XsltTextExtensions", New clsXsltTextExtensions(ReceiptWidthChars, WeightDecimalPlaces))

			'Construct the byte array
			Dim byteDocument() As Byte
			' Holds the written length of the transform output. It is captured before the writer's
			' Using block ends.
			Dim intCount As Integer

			'Transform the doc to Unicode string
			Using workStream As MemoryStream = New MemoryStream()
				'Write document to memory stream
				Dim xwsXmlWriterSettings As XmlWriterSettings = New XmlWriterSettings()
				' These settings keep the serialised input free of indentation and inserted
				' newlines. That way no line breaks appear in text nodes other than those already
				' in the document, and any added break would later become an extra receipt line.
				xwsXmlWriterSettings.Encoding = System.Text.Encoding.UTF8
				xwsXmlWriterSettings.Indent = False
				xwsXmlWriterSettings.NewLineChars = String.Empty
				xwsXmlWriterSettings.NewLineHandling = NewLineHandling.None
				' Without this, disposing xwWriter would also close workStream, and the Seek and
				' read below would fail.
				xwsXmlWriterSettings.CloseOutput = False
				Using xwWriter As XmlWriter = XmlWriter.Create(workStream, xwsXmlWriterSettings)
					xdInput.Save(xwWriter)
				End Using
				' The writer leaves the position at the end of the data. Rewinding lets the
				' XmlTextReader read the document from its first byte.
				workStream.Seek(0, IO.SeekOrigin.Begin)

				'Transform the doc to Unicode string
				Using xtrInput As XmlTextReader = New XmlTextReader(workStream)
					' A second stream receives the transform output, so the input bytes and the
					' output bytes never share a buffer.
					Using outStream As MemoryStream = New MemoryStream()
						Using swWriter As XmlTextWriter = New XmlTextWriter(outStream, System.Text.Encoding.UTF8)
							' Writing to an XmlWriter means the template's text is XML-escaped, so
							' "&" arrives as "&amp;". The HtmlDecode below turns those entities
							' back into plain characters before the text is split into lines.
							m_xctTranslator.Transform(xtrInput, xslArgs, swWriter)
							' Flush pushes any buffered text into outStream so that its Length
							' counts the whole output.
							swWriter.Flush()
							' Length is read here because disposing the XmlTextWriter closes
							' outStream, and a closed MemoryStream no longer reports its Length.
							' GetBuffer below returns the whole internal buffer, which is usually
							' longer than the data, so this count is what ReDim Preserve trims it
							' to.
							intCount = CInt(outStream.Length)
						End Using

						'Read the byte array
						byteDocument = outStream.GetBuffer

						'Resize array
						ReDim Preserve byteDocument(intCount - 1)

						'Strip UTF8 BOM information (This isn't relevant because after conversion to .NET strings, the 
						'underlying storage becomes immaterial.  Therefore skip over the BOM before the conversion to 
						'UTF16/Visual Basic string (memory representation)
						If byteDocument(0) = 239 And byteDocument(1) = 187 And byteDocument(2) = 191 Then
							' Decoding starts at offset 3 so the resulting string does not begin
							' with a U+FEFF character in front of the first printed line.
							strDocument = Text.Encoding.UTF8.GetString(byteDocument, 3, byteDocument.Length - 3)
						Else
							' Output without the mark is decoded from its first byte.
							strDocument = Text.Encoding.UTF8.GetString(byteDocument)
						End If
					End Using 'outStream
				End Using 'xtrInput
			End Using 'workStream

			'Perform htmldecode on the output
			strDocument = WebUtility.HtmlDecode(strDocument)

			'Create String() (Split string by linebreaks)
			lstRet.AddRange(Split(strDocument.Replace(vbLf, ""), vbCr))
		End If

		' Line breaks are CR-based: LF characters are dropped before splitting, so "A" LF "B" with
		' no CR stays one line, "AB". Text ending in CR gives a trailing empty entry, and empty
		' output still gives one empty entry.
		Return lstRet
	End Function

	''' <summary>
	''' Builds the docket for one sale from these parts, in order: print properties, sale
	''' properties, items, totals, payments, card receipts, POS config and receipt options. The
	''' helpers that take drSale read their further rows by its fldSaleID. When no sale row is
	''' found, the returned document has no root element.
	''' </summary>
	Public Function GetSaleData(ByVal lngSaleID As Long) As XmlDocument
		Dim xdRet As XmlDocument = New XmlDocument()
		Dim xeDocket As XmlElement = xdRet.CreateElement("docket")

		'Get sale info
		Dim drSale As clsDbSales.clsDrSales = clsDbSales.GetDataRow(lngSaleID)

		If Not drSale Is Nothing Then
			'Print properties
			xeDocket.AppendChild(BuildPrintPropertiesElement(xdRet, "receipt"))

			'Sale properties
			xeDocket.AppendChild(BuildSalePropertiesElement(xdRet, drSale))

			'Sale items
			xeDocket.AppendChild(BuildSaleItemsElement(xdRet, drSale))

			'Total
			xeDocket.AppendChild(BuildSaleTotalElement(xdRet, drSale))

			'Payments
			xeDocket.AppendChild(BuildPaymentsElement(xdRet, drSale))

			'Receipts
			xeDocket.AppendChild(BuildReceiptsElement(xdRet, drSale))

			'Config options
			xeDocket.AppendChild(BuildConfigElement(xdRet))

			'Receipt options
			xeDocket.AppendChild(BuildOptionsElement(xdRet))

			' The root is attached last, after all of its children have been built on the detached
			' element.
			xdRet.AppendChild(xeDocket)
		End If

		Return xdRet
	End Function

	''' <summary>
	''' Uses fixed sale values in the same layout as GetSaleData, but config and options are still
	''' read for real, so ConnectionString is needed. The 50 cash plus 176.65 card payments add up
	''' to the 226.65 total passed to the totals builder.
	''' </summary>
	Public Function GetSaleDataSample() As XmlDocument
		Dim xdRet As XmlDocument = New XmlDocument()
		Dim xeDocket As XmlElement = xdRet.CreateElement("docket")

		'Print properties
		xeDocket.AppendChild(BuildPrintPropertiesElementSample(xdRet, "My Store Name", "POS1", "receipt"))

		'Sale properties
		xeDocket.AppendChild(BuildSalePropertiesElementSample(xdRet, "POS1", "16", "Sam", DateTime.Now, "", 354227, "These are some sale notes", "Table #4"))

		'Sale items
		xeDocket.AppendChild(BuildSaleItemsElementSample(xdRet))

		'Total
		xeDocket.AppendChild(BuildSaleTotalElementSample(xdRet, 226.65D, 0D, 0D, 226.65D, 20.6D, 226.65D, 0D, 0D))

		'Payments
		xeDocket.AppendChild(BuildPaymentsElementSample(xdRet, 50, 176.65D, 0D))

		'Receipts
		xeDocket.AppendChild(BuildReceiptsElementSample(xdRet))

		'Config options
		xeDocket.AppendChild(BuildConfigElement(xdRet))

		'Receipt options
		xeDocket.AppendChild(BuildOptionsElement(xdRet))

		xdRet.AppendChild(xeDocket)

		Return xdRet
	End Function

	''' <summary>
	''' Builds a safe-drop docket: print properties, the drop row looked up by GUID, then config and
	''' options. An unknown GUID still produces a rooted document, with an empty safedrop element.
	''' </summary>
	Public Function GetSafeDropData(ByVal guidSafeDropGuid As Guid) As XmlDocument
		Dim xdRet As XmlDocument = New XmlDocument()
		Dim xeDocket As XmlElement = xdRet.CreateElement("docket")

		'Print properties
		xeDocket.AppendChild(BuildPrintPropertiesElement(xdRet, "safedrop"))

		'Safe drop info
		xeDocket.AppendChild(BuildSafeDropElement(xdRet, guidSafeDropGuid))

		'Config options
		xeDocket.AppendChild(BuildConfigElement(xdRet))

		'Receipt options
		xeDocket.AppendChild(BuildOptionsElement(xdRet))

		xdRet.AppendChild(xeDocket)

		Return xdRet
	End Function

	''' <summary>
	''' A fresh GUID and the current time stand in for a stored drop. The 250.0 amount is a Double
	''' literal, converted to Decimal for the parameter.
	''' </summary>
	Public Function GetSafeDropDataSample() As XmlDocument
		Dim xdRet As XmlDocument = New XmlDocument()
		Dim xeDocket As XmlElement = xdRet.CreateElement("docket")

		'Print properties
		xeDocket.AppendChild(BuildPrintPropertiesElementSample(xdRet, "My Store Name", "POS1", "safedrop"))

		'Safe drop info
		xeDocket.AppendChild(BuildSafeDropElementSample(xdRet, Guid.NewGuid(), DateTime.Now, 1234, "Sam", "POS1", 250.0))

		'Config options
		xeDocket.AppendChild(BuildConfigElement(xdRet))

		'Receipt options
		xeDocket.AppendChild(BuildOptionsElement(xdRet))

		xdRet.AppendChild(xeDocket)

		Return xdRet
	End Function

	''' <summary>
	''' Builds a shift-end docket. Shift details, the float and count figures for each payment type,
	''' and the computed takings are each looked up by the same shift ID.
	''' </summary>
	Public Function GetShiftEndData(ByVal lngShiftID As Long) As XmlDocument
		Dim xdRet As XmlDocument = New XmlDocument()
		Dim xeDocket As XmlElement = xdRet.CreateElement("docket")

		'Print properties
		xeDocket.AppendChild(BuildPrintPropertiesElement(xdRet, "shiftend"))

		'Shift info
		xeDocket.AppendChild(BuildShiftInfoElement(xdRet, lngShiftID))

		'Shift payments
		xeDocket.AppendChild(BuildShiftPaymentsElement(xdRet, lngShiftID))

		'Shift totals
		xeDocket.AppendChild(BuildShiftTotalsElement(xdRet, lngShiftID))

		'Config options
		xeDocket.AppendChild(BuildConfigElement(xdRet))

		'Receipt options
		xeDocket.AppendChild(BuildOptionsElement(xdRet))

		xdRet.AppendChild(xeDocket)

		Return xdRet
	End Function

	''' <summary>
	''' The sample shift is shown as opened eight hours before now and closed now. Its totals use a
	''' safe drop of 250, no cash out, and takings of 5065.15, which equals the 1460.15 cash plus
	''' 3605 card amounts in the sample payments.
	''' </summary>
	Public Function GetShiftEndDataSample() As XmlDocument
		Dim xdRet As XmlDocument = New XmlDocument()
		Dim xeDocket As XmlElement = xdRet.CreateElement("docket")

		'Print properties
		xeDocket.AppendChild(BuildPrintPropertiesElementSample(xdRet, "My Store Name", "POS1", "shiftend"))

		'Shift info
		xeDocket.AppendChild(BuildShiftInfoElementSample(xdRet, 1234, DateTime.Now.AddHours(-8), DateTime.Now, True, "POS1", ""))

		'Shift payments
		xeDocket.AppendChild(BuildShiftPaymentsElementSample(xdRet))

		'Shift totals
		xeDocket.AppendChild(BuildShiftTotalsElementSample(xdRet, 1234, 250, 0, 5065.15))

		'Config options
		xeDocket.AppendChild(BuildConfigElement(xdRet))

		'Receipt options
		xeDocket.AppendChild(BuildOptionsElement(xdRet))

		xdRet.AppendChild(xeDocket)

		Return xdRet
	End Function

	''' <summary>
	''' Builds a cash-deposit docket: shift details, the cash float and takings figures, and the
	''' till-count denominations recorded for the shift.
	''' </summary>
	Public Function GetCashDepositData(ByVal lngShiftID As Long) As XmlDocument
		Dim xdRet As XmlDocument = New XmlDocument()
		Dim xeDocket As XmlElement = xdRet.CreateElement("docket")

		'Print properties
		xeDocket.AppendChild(BuildPrintPropertiesElement(xdRet, "cashdeposit"))

		'Shift info
		xeDocket.AppendChild(BuildShiftInfoElement(xdRet, lngShiftID))

		'Cash deposit
		xeDocket.AppendChild(BuildCashDepositElement(xdRet, lngShiftID))

		'Denominations
		xeDocket.AppendChild(BuildDenominationsElement(xdRet, lngShiftID))

		'Config options
		xeDocket.AppendChild(BuildConfigElement(xdRet))

		'Receipt options
		xeDocket.AppendChild(BuildOptionsElement(xdRet))

		xdRet.AppendChild(xeDocket)

		Return xdRet
	End Function

	''' <summary>
	''' In the sample, the denomination names and values still come from the database list, but
	''' every count and total is zero.
	''' </summary>
	Public Function GetCashDepositDataSample() As XmlDocument
		Dim xdRet As XmlDocument = New XmlDocument()
		Dim xeDocket As XmlElement = xdRet.CreateElement("docket")

		'Print properties
		xeDocket.AppendChild(BuildPrintPropertiesElementSample(xdRet, "My Store Name", "POS1", "cashdeposit"))

		'Shift info
		xeDocket.AppendChild(BuildShiftInfoElementSample(xdRet, 1234, DateTime.Now.AddHours(-8), DateTime.Now, True, "POS1", ""))

		'Cash deposit
		xeDocket.AppendChild(BuildCashDepositElementSample(xdRet))

		'Denominations
		xeDocket.AppendChild(BuildDenominationsElementSample(xdRet))

		'Config options
		xeDocket.AppendChild(BuildConfigElement(xdRet))

		'Receipt options
		xeDocket.AppendChild(BuildOptionsElement(xdRet))

		xdRet.AppendChild(xeDocket)

		Return xdRet
	End Function

	''' <summary>
	''' Builds a minimal docket for a caller-named type: print properties, config, options and sale
	''' properties only, with config and options placed before the sale. A custom stylesheet
	''' therefore sees no items, totals or payments. A missing sale leaves the document without a
	''' root.
	''' </summary>
	Public Function GetCustomData(ByVal strDocketType As String, ByVal lngSaleID As Long) As XmlDocument
		Dim xdRet As XmlDocument = New XmlDocument()
		Dim xeDocket As XmlElement = xdRet.CreateElement("docket")

		'Get sale info
		Dim drSale As clsDbSales.clsDrSales = clsDbSales.GetDataRow(lngSaleID)

		If Not drSale Is Nothing Then
			'Print properties
			xeDocket.AppendChild(BuildPrintPropertiesElement(xdRet, strDocketType))

			'Config options
			xeDocket.AppendChild(BuildConfigElement(xdRet))

			'Receipt options
			xeDocket.AppendChild(BuildOptionsElement(xdRet))

			'Sale properties
			xeDocket.AppendChild(BuildSalePropertiesElement(xdRet, drSale))

			xdRet.AppendChild(xeDocket)
		End If

		Return xdRet
	End Function

	''' <summary>
	''' Builds the same four parts as GetCustomData from fixed values; the type name is passed
	''' through unchanged.
	''' </summary>
	Public Function GetCustomDataSample(ByVal strDocketType As String) As XmlDocument
		Dim xdRet As XmlDocument = New XmlDocument()
		Dim xeDocket As XmlElement = xdRet.CreateElement("docket")

		'Print properties
		xeDocket.AppendChild(BuildPrintPropertiesElementSample(xdRet, "My Store Name", "POS1", strDocketType))

		'Config options
		xeDocket.AppendChild(BuildConfigElement(xdRet))

		'Receipt options
		xeDocket.AppendChild(BuildOptionsElement(xdRet))

		'Sale properties
		xeDocket.AppendChild(BuildSalePropertiesElementSample(xdRet, "POS1", "16", "Sam", DateTime.Now, "", 354227, "These are some sale notes", "Table #4"))

		xdRet.AppendChild(xeDocket)

		Return xdRet
	End Function

#End Region

#Region " Private methods "

	''' <summary>
	''' Creates one paymentitem per shift payment row, naming it through the payments dictionary. A
	''' row whose fldPaymentID is not a dictionary key makes Item throw KeyNotFoundException.
	''' </summary>
	Private Function BuildShiftPaymentsElement(ByVal xdDocument As XmlDocument,
										 ByVal lngShiftID As Long) As XmlElement

		Dim xeRet As XmlElement = xdDocument.CreateElement("shiftpayments")
		Dim drSalesShiftPayments As DataRow
		Dim dicPayments As Dictionary(Of Long, String) = clsDbPayments.GetPaymentsDictionary(True)
		' Holds the per-shift payment rows for this shift, in the order the data layer returns
		' them.
		Dim datSalesShiftPayments As DataTable = clsDbSalesShiftPayments.GetDataTable(New SqlClient.SqlParameter("@fldSalesShiftID", lngShiftID))

		For Each drSalesShiftPayments In datSalesShiftPayments.Rows
			'If cash payment, then create as cash payment
			If dicPayments.Item(CLng(drSalesShiftPayments("fldPaymentID"))).ToUpper = "CASH" Then
				xeRet.AppendChild(BuildPaymentsItemElement(xdDocument, drSalesShiftPayments, dicPayments))
			Else
				xeRet.AppendChild(BuildPaymentsItemElement(xdDocument, drSalesShiftPayments, dicPayments))
			End If
		Next
		Return xeRet
	End Function

	''' <summary>
	''' Builds three fixed payment types. Ids 1 to 3 match the ids BuildPaymentsElementSample uses
	''' for CASH, EFTPOS and CHEQUE.
	''' </summary>
	Private Function BuildShiftPaymentsElementSample(ByVal xdDocument As XmlDocument) As XmlElement
		Dim xeReturn As XmlElement = xdDocument.CreateElement("shiftpayments")

		xeReturn.AppendChild(BuildPaymentsItemElementSample(xdDocument, 1, "CASH", 200.0, 325.45, 1460.15, 0.0))

		xeReturn.AppendChild(BuildPaymentsItemElementSample(xdDocument, 2, "EFTPOS", 0.0, 3605D, 3605D, 0.0))

		xeReturn.AppendChild(BuildPaymentsItemElementSample(xdDocument, 3, "CHEQUE", 0.0, 0.0, 0.0, 0.0))

		Return xeReturn
	End Function

	''' <summary>
	''' Emits only rows whose payment name is CASH in any letter case. Each such row adds floatin,
	''' floatout, amounttaken and difference as flat children, with no wrapper per row. With no cash
	''' row the cashdeposit element is empty; with two cash rows the four children appear twice in
	''' sequence.
	''' </summary>
	Private Function BuildCashDepositElement(ByVal xdDocument As XmlDocument,
										 ByVal lngShiftID As Long) As XmlElement

		Dim xeRet As XmlElement = xdDocument.CreateElement("cashdeposit")
		Dim drSalesShiftPayments As DataRow
		Dim dicPayments As Dictionary(Of Long, String) = clsDbPayments.GetPaymentsDictionary(True)
		Dim datSalesShiftPayments As DataTable = clsDbSalesShiftPayments.GetDataTable(New SqlClient.SqlParameter("@fldSalesShiftID", lngShiftID))

		For Each drSalesShiftPayments In datSalesShiftPayments.Rows
			'If cash payment, then create as cash payment
			If dicPayments.Item(CLng(drSalesShiftPayments("fldPaymentID"))).ToUpper = "CASH" Then
				Dim decChangeTotal As Decimal = clsDbSalesPayments.GetChangeTotalForShift(lngShiftID, drSalesShiftPayments("fldPaymentID"))

				'Float in
				xeRet.AppendChild(CreateTextElement(xdDocument, "floatin", CDec(drSalesShiftPayments("fldSalesShiftPaymentAmount"))))

				'Float out
				xeRet.AppendChild(CreateTextElement(xdDocument, "floatout", CDec(drSalesShiftPayments("fldSalesShiftCountedAmount"))))

				'Amount taken
				xeRet.AppendChild(CreateTextElement(xdDocument, "amounttaken", CDec(drSalesShiftPayments("fldSalesShiftPaymentCollected"))))

				'Difference (cash over/short)
				xeRet.AppendChild(CreateTextElement(xdDocument, "difference", CDec(drSalesShiftPayments("fldSalesShiftPaymentDiffrence"))))
			End If
		Next
		Return xeRet
	End Function

	''' <summary>
	''' Uses the same figures as the CASH item in BuildShiftPaymentsElementSample, so the sample
	''' deposit and sample shift end agree.
	''' </summary>
	Private Function BuildCashDepositElementSample(ByVal xdDocument As XmlDocument) As XmlElement
		Dim xeRet As XmlElement = xdDocument.CreateElement("cashdeposit")

		'Float in
		xeRet.AppendChild(CreateTextElement(xdDocument, "floatin", 200.0D))

		'Float out
		xeRet.AppendChild(CreateTextElement(xdDocument, "floatout", 325.45D))

		'Amount taken
		xeRet.AppendChild(CreateTextElement(xdDocument, "amounttaken", 1460.15D))

		'Difference
		xeRet.AppendChild(CreateTextElement(xdDocument, "difference", 0.0D))

		Return xeRet
	End Function

	''' <summary>
	''' Lists every configured denomination in SortIndex order, filled in with the shift's till
	''' count where one exists. The LEFT JOIN keeps denominations not counted in this shift, which
	''' then get a count of 0 and a total of 0.
	''' </summary>
	Private Function BuildDenominationsElement(ByVal xdDocument As XmlDocument,
										 ByVal lngShiftID As Long) As XmlElement

		Dim xeCashDeposit As XmlElement = xdDocument.CreateElement("denominations")

		Dim xeDeposit As XmlElement
		Dim strSql As String

		Using cnnSql As New SqlClient.SqlConnection(ConnectionString)
			cnnSql.Open()

			' Two result columns are both called Value, so the reader below addresses columns by
			' position: 0 is the name, 1 the denomination value, 2 the counted value, 3 the count
			' and 4 the total.
			strSql = "SELECT ptcd.[Name], ptcd.[Value], ptc.[Value], ptc.[Count], ptc.[TotalValue] FROM [PosTillCountDenominations] ptcd " +
			"LEFT JOIN (SELECT [DenominationID], [Value], [Count], [TotalValue] FROM [PosTillCounts] WHERE [fldSalesShiftID] = @fldSalesShiftID) ptc ON ptc.[DenominationID] = ptcd.[DenominationID] " +
			"ORDER BY ptcd.[SortIndex] ASC"

			Using cmdSql As New SqlClient.SqlCommand(strSql, cnnSql)
				' The shift ID is a typed BigInt parameter inside the derived table, so only this
				' shift's counts take part in the join.
				cmdSql.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngShiftID

				Using rdrSql As SqlClient.SqlDataReader = cmdSql.ExecuteReader
					Try
						Do While rdrSql.Read()
							xeDeposit = xdDocument.CreateElement("denomination")
							xeDeposit.AppendChild(CreateTextElement(xdDocument, "name", CStr(rdrSql(0))))

							' The value recorded with the count takes precedence. The
							' denomination's own value is used only when the row has no count.
							If Not rdrSql.IsDBNull(2) Then
								xeDeposit.AppendChild(CreateTextElement(xdDocument, "value", CStr(rdrSql(2))))
							Else
								xeDeposit.AppendChild(CreateTextElement(xdDocument, "value", CStr(rdrSql(1))))
							End If

							If Not rdrSql.IsDBNull(3) Then
								xeDeposit.AppendChild(CreateTextElement(xdDocument, "count", CStr(rdrSql(3))))
							Else
								' Integer 0 binds to the Long overload of CreateTextElement and
								' writes the text "0".
								xeDeposit.AppendChild(CreateTextElement(xdDocument, "count", 0))
							End If

							If Not rdrSql.IsDBNull(4) Then
								xeDeposit.AppendChild(CreateTextElement(xdDocument, "total", CStr(rdrSql(4))))
							Else
								xeDeposit.AppendChild(CreateTextElement(xdDocument, "total", 0))
							End If

							xeCashDeposit.AppendChild(xeDeposit)
						Loop
					Finally
						' Always call Close when done reading
						rdrSql.Close()
					End Try
				End Using
			End Using
			cnnSql.Close()
		End Using

		Return xeCashDeposit
	End Function

	''' <summary>
	''' Builds the same layout with every count and total set to zero, using only the denomination
	''' list.
	''' </summary>
	Private Function BuildDenominationsElementSample(ByVal xdDocument As XmlDocument) As XmlElement
		Dim xeCashDeposit As XmlElement = xdDocument.CreateElement("denominations")

		Dim xeDeposit As XmlElement
		Dim strSql As String

		Using cnnSql As New SqlClient.SqlConnection(ConnectionString)
			cnnSql.Open()

			strSql = "SELECT [Name], [Value] FROM [PosTillCountDenominations] ORDER BY [SortIndex] ASC"

			Using cmdSql As New SqlClient.SqlCommand(strSql, cnnSql)

				Using rdrSql As SqlClient.SqlDataReader = cmdSql.ExecuteReader
					Try
						Do While rdrSql.Read()
							xeDeposit = xdDocument.CreateElement("denomination")
							xeDeposit.AppendChild(CreateTextElement(xdDocument, "name", CStr(rdrSql(0))))
							xeDeposit.AppendChild(CreateTextElement(xdDocument, "value", CStr(rdrSql(1))))
							xeDeposit.AppendChild(CreateTextElement(xdDocument, "count", 0))
							xeDeposit.AppendChild(CreateTextElement(xdDocument, "total", 0))

							xeCashDeposit.AppendChild(xeDeposit)
						Loop
					Finally
						' Always call Close when done reading
						rdrSql.Close()
					End Try
				End Using
			End Using
			cnnSql.Close()
		End Using

		Return xeCashDeposit
	End Function

	''' <summary>
	''' Builds the six children of a shift-level payment item. The name lookup throws for a payment
	''' ID that is missing from dicPayments.
	''' </summary>
	Private Function BuildPaymentsItemElement(ByVal xdDocument As XmlDocument,
											ByVal drSalesShiftPayments As DataRow,
											ByVal dicPayments As Dictionary(Of Long, String)) As XmlElement

		Dim xeRet As XmlElement = xdDocument.CreateElement("paymentitem")
		'Id
		xeRet.AppendChild(CreateTextElement(xdDocument, "paymentid", CLng(drSalesShiftPayments("fldPaymentID"))))

		'Name
		xeRet.AppendChild(CreateTextElement(xdDocument, "paymentname", dicPayments.Item(CLng(drSalesShiftPayments("fldPaymentID")))))

		'Float in
		xeRet.AppendChild(CreateTextElement(xdDocument, "floatin", CDec(drSalesShiftPayments("fldSalesShiftPaymentAmount"))))

		'Float out
		xeRet.AppendChild(CreateTextElement(xdDocument, "floatout", CDec(drSalesShiftPayments("fldSalesShiftCountedAmount"))))

		'Amount taken
		xeRet.AppendChild(CreateTextElement(xdDocument, "amounttaken", CDec(drSalesShiftPayments("fldSalesShiftPaymentCollected"))))

		'Difference (over/short)
		xeRet.AppendChild(CreateTextElement(xdDocument, "difference", CDec(drSalesShiftPayments("fldSalesShiftPaymentDiffrence"))))

		Return xeRet
	End Function

	''' <summary>
	''' The lngSaleID argument is written as the paymentid element.
	''' </summary>
	Private Function BuildPaymentsItemElementSample(ByVal xdDocument As XmlDocument,
													ByVal lngSaleID As Long,
													ByVal strPaymentName As String,
													ByVal decFloatIn As Decimal,
													ByVal decFloatOut As Decimal,
													ByVal decAmountTaken As Decimal,
													ByVal decDifference As Decimal) As XmlElement

		Dim xeRet As XmlElement = xdDocument.CreateElement("paymentitem")
		'Id
		xeRet.AppendChild(CreateTextElement(xdDocument, "paymentid", lngSaleID))

		'Name
		xeRet.AppendChild(CreateTextElement(xdDocument, "paymentname", strPaymentName))

		'Float in
		xeRet.AppendChild(CreateTextElement(xdDocument, "floatin", decFloatIn))

		'Float out
		xeRet.AppendChild(CreateTextElement(xdDocument, "floatout", decFloatOut))

		'Amount taken
		xeRet.AppendChild(CreateTextElement(xdDocument, "amounttaken", decAmountTaken))

		'Difference
		xeRet.AppendChild(CreateTextElement(xdDocument, "difference", decDifference))

		Return xeRet
	End Function

	''' <summary>
	''' Looks up shift details by ID; an unknown ID gives an empty shiftinfo element. In the format
	''' string, T is written as a literal between date and time, and zzz appends the local UTC
	''' offset as +hh:mm. CDate on the close date needs that column to be filled.
	''' </summary>
	Private Function BuildShiftInfoElement(ByVal xdDocument As XmlDocument,
												   ByVal lngShiftID As Long) As XmlElement
		Dim drShift As DataRow = clsDbSalesShift.GetDataRow(New SqlClient.SqlParameter("@fldSalesShiftID", lngShiftID))

		Dim xeRet As XmlElement = xdDocument.CreateElement("shiftinfo")

		If Not drShift Is Nothing Then
			'Shift ID
			xeRet.AppendChild(CreateTextElement(xdDocument, "shiftid", CLng(drShift("fldSalesShiftID"))))

			'Shift open date
			xeRet.AppendChild(CreateTextElement(xdDocument, "opentimestamp", CDate(drShift("fldSalesShiftOpenDate")).ToString("yyyy-MM-ddTHH:mm:sszzz")))

			'Shift close date
			xeRet.AppendChild(CreateTextElement(xdDocument, "closetimestamp", CDate(drShift("fldSalesShiftCloseDate")).ToString("yyyy-MM-ddTHH:mm:sszzz")))

			'Closed
			xeRet.AppendChild(CreateTextElement(xdDocument, "closed", CBool(drShift("fldSalesShiftClosed"))))

			'Terminal name
			xeRet.AppendChild(CreateTextElement(xdDocument, "terminal", CStr(drShift("fldSalesShiftcomputerName"))))

			'Note
			If drShift.IsNull("fldSalesShiftNote") Then
				' A null note becomes an empty note element rather than being left out, so the
				' stylesheet always finds it.
				xeRet.AppendChild(CreateTextElement(xdDocument, "note", ""))
			Else
				xeRet.AppendChild(CreateTextElement(xdDocument, "note", CStr(drShift("fldSalesShiftNote"))))
			End If
		End If

		Return xeRet
	End Function

	''' <summary>
	''' Writes each argument using the same formats and element names as BuildShiftInfoElement.
	''' </summary>
	Private Function BuildShiftInfoElementSample(ByVal xdDocument As XmlDocument,
										 ByVal lngShiftID As Long,
										 ByVal dtOpen As DateTime,
										 ByVal dtClose As DateTime,
										 ByVal blnClosed As Boolean,
										 ByVal strTerminal As String,
										 ByVal strNote As String) As XmlElement
		Dim xeRet As XmlElement = xdDocument.CreateElement("shiftinfo")

		'Shift ID
		xeRet.AppendChild(CreateTextElement(xdDocument, "shiftid", lngShiftID))

		'Shift open date
		xeRet.AppendChild(CreateTextElement(xdDocument, "opentimestamp", dtOpen.ToString("yyyy-MM-ddTHH:mm:sszzz")))

		'Shift close date
		xeRet.AppendChild(CreateTextElement(xdDocument, "closetimestamp", dtClose.ToString("yyyy-MM-ddTHH:mm:sszzz")))

		'Closed
		xeRet.AppendChild(CreateTextElement(xdDocument, "closed", blnClosed))

		'Terminal name
		xeRet.AppendChild(CreateTextElement(xdDocument, "terminal", strTerminal))

		'Note
		xeRet.AppendChild(CreateTextElement(xdDocument, "note", strNote))

		Return xeRet
	End Function

	''' <summary>
	''' Sums the shift's payment transactions into takings and cash out, and adds the recorded
	''' safe-drop total. Transactions for the active payment whose description is exactly CASH are
	''' each rounded to five cents before being added. All other payment types are added unrounded.
	''' </summary>
	Private Function BuildShiftTotalsElement(ByVal xdDocument As XmlDocument,
											   ByVal lngShiftID As Long) As XmlElement

		Dim xeRet As XmlElement = xdDocument.CreateElement("shifttotals")
		' Stays -1 when no active payment is described as CASH; in that case no transaction is
		' rounded.
		Dim lngCashPaymentID As Int32 = -1

		Using dtPayments As clsDbPayments.clsDtPayments = clsDbPayments.GetDataTable(New SqlClient.SqlParameter("@fldPaymentActive", True))
			For Each drPayments As clsDbPayments.clsDrPayments In dtPayments.Rows
				' This is an exact, case-sensitive comparison, unlike the ToUpper checks in the
				' shift payment builders. Only the first match is kept.
				If drPayments.fldPaymentDescription = "CASH" Then
					lngCashPaymentID = drPayments.fldPaymentID
					Exit For
				End If
			Next
		End Using
		Dim decTotalTaking As Decimal = 0
		Dim decTotalCashOut As Decimal = 0
		Using dtPayments As clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction = clsDbPosPaymentsTransaction.GetShiftPayments(lngShiftID)

			For Each drPayments As clsDbPosPaymentsTransaction.clsDrPosPaymentsTransaction In dtPayments.Rows
				If lngCashPaymentID <> -1 AndAlso drPayments.TransactionPaymentID = lngCashPaymentID Then
					' Rounding each transaction before summing can give a different total from
					' rounding the sum once.
					decTotalTaking += modHelpers.RoundMoneyToFiveCents(drPayments.TransactionAmount)
				Else
					decTotalTaking += drPayments.TransactionAmount
				End If

				' TransactionAmount2 is summed across every payment type to give the cash-out
				' total.
				decTotalCashOut += drPayments.TransactionAmount2
			Next
		End Using

		xeRet.AppendChild(CreateTextElement(xdDocument, "totalsafedrop", clsDbPosSafeDrop.GetShiftSafeDropTotal(lngShiftID)))

		'Cashout
		xeRet.AppendChild(CreateTextElement(xdDocument, "totalcashout", decTotalCashOut))

		'Total takings
		xeRet.AppendChild(CreateTextElement(xdDocument, "totaltakings", decTotalTaking))

		Return xeRet
	End Function

	''' <summary>
	''' Writes the three totals as given, in the same child order as BuildShiftTotalsElement.
	''' </summary>
	Private Function BuildShiftTotalsElementSample(ByVal xdDocument As XmlDocument,
										   ByVal lngShiftID As Long,
										   ByVal decSafeDropTotal As Decimal,
										   ByVal decTotalCashOut As Decimal,
										   ByVal decTotalTaking As Decimal) As XmlElement
		Dim xeRet As XmlElement = xdDocument.CreateElement("shifttotals")

		xeRet.AppendChild(CreateTextElement(xdDocument, "totalsafedrop", decSafeDropTotal))

		'Cashout
		xeRet.AppendChild(CreateTextElement(xdDocument, "totalcashout", decTotalCashOut))

		'Total takings
		xeRet.AppendChild(CreateTextElement(xdDocument, "totaltakings", decTotalTaking))

		Return xeRet
	End Function

	''' <summary>
	''' Looks up a safe drop by GUID; an unknown GUID gives an empty safedrop element. Every column
	''' read here must be non-null, because the conversions have no DBNull handling.
	''' </summary>
	Private Function BuildSafeDropElement(ByVal xdDocument As XmlDocument,
												   ByVal guidSafeDropGuid As Guid) As XmlElement
		Dim drSafeDrop As DataRow = clsDbPosSafeDrop.GetDataRow(New SqlClient.SqlParameter("@SafeDropGuid", guidSafeDropGuid))

		Dim xeRet As XmlElement = xdDocument.CreateElement("safedrop")

		If Not drSafeDrop Is Nothing Then
			'Safe drop GUID
			xeRet.AppendChild(CreateTextElement(xdDocument, "guid", CType(drSafeDrop("SafeDropGuid"), Guid).ToString()))

			'Safe drop date
			xeRet.AppendChild(CreateTextElement(xdDocument, "timestamp", CDate(drSafeDrop("SafeDropDate")).ToString("yyyy-MM-ddTHH:mm:sszzz")))

			'Shift ID
			xeRet.AppendChild(CreateTextElement(xdDocument, "shiftid", CLng(drSafeDrop("SafeDropShiftID"))))

			'Operator name
			xeRet.AppendChild(CreateTextElement(xdDocument, "operatorname", CStr(drSafeDrop("SafeDropUser"))))

			'Terminal name
			xeRet.AppendChild(CreateTextElement(xdDocument, "terminal", CStr(drSafeDrop("SafeDropTerminal"))))

			'Amount
			xeRet.AppendChild(CreateTextElement(xdDocument, "amount", CDec(drSafeDrop("SafeDropAmount"))))
		End If

		Return xeRet
	End Function

	''' <summary>
	''' Writes the arguments with the same formats and element names as BuildSafeDropElement.
	''' </summary>
	Private Function BuildSafeDropElementSample(ByVal xdDocument As XmlDocument,
										 ByVal gSafeDropID As Guid,
										 ByVal dtTimestamp As DateTime,
										 ByVal lngShiftID As Long,
										 ByVal strOperatorName As String,
										 ByVal strTerminal As String,
										 ByVal decAmount As Decimal) As XmlElement
		Dim xeRet As XmlElement = xdDocument.CreateElement("safedrop")

		'Safe drop ID
		xeRet.AppendChild(CreateTextElement(xdDocument, "guid", gSafeDropID.ToString()))

		'Safe drop date
		xeRet.AppendChild(CreateTextElement(xdDocument, "timestamp", dtTimestamp.ToString("yyyy-MM-ddTHH:mm:sszzz")))

		'Shift ID
		xeRet.AppendChild(CreateTextElement(xdDocument, "shiftid", lngShiftID))

		'Operator name
		xeRet.AppendChild(CreateTextElement(xdDocument, "operatorname", strOperatorName))

		'Terminal name
		xeRet.AppendChild(CreateTextElement(xdDocument, "terminal", strTerminal))

		'Amount
		xeRet.AppendChild(CreateTextElement(xdDocument, "amount", decAmount))
		Return xeRet
	End Function

	''' <summary>
	''' The site comes from Config.SiteName, the terminal from Settings.TerminalName and the
	''' operator from this object's properties. The timestamp is the moment the docket is built, not
	''' the sale time. The type is the docket kind: receipt, safedrop, shiftend, cashdeposit or a
	''' custom name.
	''' </summary>
	Private Function BuildPrintPropertiesElement(ByVal xdDocument As XmlDocument,
												 ByVal strDocketType As String) As XmlElement
		Dim xeProperties As XmlElement = xdDocument.CreateElement("printproperties")

		'Site ID
		xeProperties.AppendChild(CreateTextElement(xdDocument, "site", Config.SiteName))

		'Terminal name
		xeProperties.AppendChild(CreateTextElement(xdDocument, "terminal", Settings.TerminalName))

		'Operator code
		xeProperties.AppendChild(CreateTextElement(xdDocument, "operatorcode", OperatorCode))

		'Operator name
		xeProperties.AppendChild(CreateTextElement(xdDocument, "operatorname", OperatorName))

		'Date/time
		xeProperties.AppendChild(CreateTextElement(xdDocument, "timestamp", Now.ToString("yyyy-MM-ddTHH:mm:sszzz")))

		'Docket type
		xeProperties.AppendChild(CreateTextElement(xdDocument, "type", strDocketType))

		Return xeProperties
	End Function

	''' <summary>
	''' The site name comes from the argument. The terminal, operator and timestamp are taken the
	''' same way as in BuildPrintPropertiesElement.
	''' </summary>
	Private Function BuildPrintPropertiesElementSample(ByVal xdDocument As XmlDocument,
													   ByVal strSiteName As String,
													   ByVal strTerminal As String,
													   ByVal strDocketType As String) As XmlElement
		Dim xeProperties As XmlElement = xdDocument.CreateElement("printproperties")

		'Site ID
		xeProperties.AppendChild(CreateTextElement(xdDocument, "site", strSiteName))

		'Terminal name
		xeProperties.AppendChild(CreateTextElement(xdDocument, "terminal", Settings.TerminalName))

		'Operator code
		xeProperties.AppendChild(CreateTextElement(xdDocument, "operatorcode", OperatorCode))

		'Operator name
		xeProperties.AppendChild(CreateTextElement(xdDocument, "operatorname", OperatorName))

		'Date/time
		xeProperties.AppendChild(CreateTextElement(xdDocument, "timestamp", Now.ToString("yyyy-MM-ddTHH:mm:sszzz")))

		'Docket type
		xeProperties.AppendChild(CreateTextElement(xdDocument, "type", strDocketType))

		Return xeProperties
	End Function

	''' <summary>
	''' Every nullable column becomes an empty element instead of being left out, so the stylesheet
	''' always finds the same eight children. The timestamp here is the sale's own time, not the
	''' print time.
	''' </summary>
	Private Function BuildSalePropertiesElement(ByVal xdDocument As XmlDocument,
												ByVal drSale As clsDbSales.clsDrSales) As XmlElement
		Dim xeProperties As XmlElement = xdDocument.CreateElement("saleproperties")

		'Terminal name
		If drSale.IsNull("fldSaleComputerName") Then
			xeProperties.AppendChild(CreateTextElement(xdDocument, "terminal", ""))
		Else
			xeProperties.AppendChild(CreateTextElement(xdDocument, "terminal", CType(drSale.fldSaleComputerName, String)))
		End If

		'Operator code
		If drSale.IsfldOperatorCodeNull() Then
			xeProperties.AppendChild(CreateTextElement(xdDocument, "operatorcode", ""))
			xeProperties.AppendChild(CreateTextElement(xdDocument, "operatorname", ""))
		Else
			xeProperties.AppendChild(CreateTextElement(xdDocument, "operatorcode", CType(drSale.fldOperatorCode, String)))
			' The operator name is resolved from the code stored on the sale, not from
			' OperatorName, so the sale's operator appears here even when another operator is set
			' on this object.
			xeProperties.AppendChild(CreateTextElement(xdDocument, "operatorname", clsDbOperator.ResolveOperator(CType(drSale.fldOperatorCode, String))))
		End If

		'Date/time
		xeProperties.AppendChild(CreateTextElement(xdDocument, "timestamp", drSale.fldSaleDateTime.ToString("yyyy-MM-ddTHH:mm:sszzz")))

		'Invoice number
		If drSale.IsfldSaleInvoiceNumberNull() Then
			xeProperties.AppendChild(CreateTextElement(xdDocument, "invoicenum", ""))
		Else
			xeProperties.AppendChild(CreateTextElement(xdDocument, "invoicenum", CType(drSale.fldSaleInvoiceNumber, String)))
		End If

		'Sale ID
		xeProperties.AppendChild(CreateTextElement(xdDocument, "saleid", CType(drSale.fldSaleID, String)))

		'Sale notes
		If drSale.IsSaleNotesNull() Then
			xeProperties.AppendChild(CreateTextElement(xdDocument, "salenotes", ""))
		Else
			xeProperties.AppendChild(CreateTextElement(xdDocument, "salenotes", CType(drSale.SaleNotes, String)))
		End If

		'Table
		If drSale.IsTableIDNull() Then
			xeProperties.AppendChild(CreateTextElement(xdDocument, "table", ""))
		Else
			' A table ID that matches no row gives an empty table name. Otherwise the first
			' matching row's Name is used.
			Using dtTable As clsDbPosTable.clsDtPosTable = clsDbPosTable.GetDataTable(clsDbPosTable.ParamPosTableID(drSale.TableID))
				If dtTable.Rows.Count = 0 Then
					xeProperties.AppendChild(CreateTextElement(xdDocument, "table", ""))
				Else
					xeProperties.AppendChild(CreateTextElement(xdDocument, "table", CType(dtTable.Rows(0), clsDbPosTable.clsDrPosTable).Name))
				End If
			End Using
		End If

		Return xeProperties
	End Function

	Private Function BuildSalePropertiesElementSample(ByVal xdDocument As XmlDocument,
												ByVal strTerminal As String,
												ByVal strOperatorCode As String,
												ByVal strOperatorName As String,
												ByVal dtTimestamp As DateTime,
												ByVal strInvoiceNum As String,
												ByVal lngSaleID As Long,
												ByVal strSaleNotes As String,
												ByVal strTable As String) As XmlElement
		Dim xeProperties As XmlElement = xdDocument.CreateElement("saleproperties")

		'Terminal name
		xeProperties.AppendChild(CreateTextElement(xdDocument, "terminal", strTerminal))

		'Operator code
		xeProperties.AppendChild(CreateTextElement(xdDocument, "operatorcode", strOperatorCode))

		'Operator name
		xeProperties.AppendChild(CreateTextElement(xdDocument, "operatorname", strOperatorName))

		'Date/time
		xeProperties.AppendChild(CreateTextElement(xdDocument, "timestamp", dtTimestamp.ToString("yyyy-MM-ddTHH:mm:sszzz")))

		'Invoice number
		xeProperties.AppendChild(CreateTextElement(xdDocument, "invoicenum", strInvoiceNum))

		'Sale ID
		xeProperties.AppendChild(CreateTextElement(xdDocument, "saleid", lngSaleID))

		'Sale notes
		xeProperties.AppendChild(CreateTextElement(xdDocument, "salenotes", strSaleNotes))

		'Table
		xeProperties.AppendChild(CreateTextElement(xdDocument, "table", strTable))

		Return xeProperties
	End Function

	''' <summary>
	''' Builds the item tree. Top-level rows, those with no ParentSaleProductID, become item
	''' elements in table order, and BuildSaleItemsElementInternal nests their descendants under
	''' subitems. lstProcessedIDs is shared across the whole walk so that no row is emitted twice. A
	''' row whose parent ID matches no row in the table is never reached and never appears.
	''' </summary>
	Private Function BuildSaleItemsElement(ByVal xdDocument As XmlDocument,
										   ByVal drSale As clsDbSales.clsDrSales) As XmlElement
		Dim lstProcessedIDs As New List(Of Integer)

		Dim xeSaleItems As XmlElement = xdDocument.CreateElement("saleitems")

		'Produce product-weightbased lookup
		Dim dicProductWeightBased As Dictionary(Of String, Boolean) = clsDbProduct.GetProductWeightBasedDictionary()

		'Get sales products dataview
		Dim datSalesProducts As DataTable = clsDbSalesProducts.GetSaleItems(drSale.fldSaleID)

		'Now iterate over all top-level and child sales products
		For Each drSalesProduct As DataRow In datSalesProducts.Rows
			'If top-level product
			If drSalesProduct.IsNull("ParentSaleProductID") AndAlso Not lstProcessedIDs.Contains(CInt(drSalesProduct("fldSaleProductID"))) Then
				'Build salesitem element
				Dim xeSalesItem As XmlElement = BuildSaleItemsElementInternal(xdDocument, drSale, dicProductWeightBased, datSalesProducts, drSalesProduct, lstProcessedIDs)

				'Add to sale items
				xeSaleItems.AppendChild(xeSalesItem)

				'Mark as processed
				lstProcessedIDs.Add(CInt(drSalesProduct("fldSaleProductID")))
			End If
		Next

		' Empty saleitems element when the sale has no product rows.
		Return xeSaleItems
	End Function

	''' <summary>
	''' Builds one plain line and a second line carrying one child item under subitems, matching the
	''' nesting BuildSaleItemsElementInternal produces.
	''' </summary>
	Private Function BuildSaleItemsElementSample(ByVal xdDocument As XmlDocument) As XmlElement
		Dim xeSaleItems As XmlElement = xdDocument.CreateElement("saleitems")

		Dim xeSaleItem As XmlElement = BuildSaleItemElementSample(xdDocument,
																  "028557463958432",
																  "1920",
																  "Product #1",
																  1,
																  0,
																  False,
																  False,
																  False,
																  False,
																  110D,
																  100D,
																  110D,
																  101D,
																  "Sale line note #1")

		xeSaleItems.AppendChild(xeSaleItem)

		xeSaleItem = BuildSaleItemElementSample(xdDocument,
												"028557463958432",
												"1920",
												"Product #2",
												1,
												0.65D,
												True,
												True,
												False,
												False,
												194.846153D,
												115.136363D,
												126.65D,
												11.513636D,
												"Sale line note #2")

		Dim xeSubItems As XmlElement = xdDocument.CreateElement("subitems")
		Dim xeSubItem As XmlElement = BuildSaleItemElementSample(xdDocument,
																 "028557463958432",
																 "1920",
																 "Child Product #1",
																 1,
																 0,
																 False,
																 False,
																 False,
																 False,
																 0.0D,
																 0.0D,
																 20D,
																 0.0D,
																 "Sub-item note")

		xeSubItems.AppendChild(xeSubItem)
		xeSaleItem.AppendChild(xeSubItems)

		xeSaleItems.AppendChild(xeSaleItem)

		Return xeSaleItems
	End Function

	''' <summary>
	''' Works depth-first: builds this row's item, marks it processed, then scans the whole table
	''' for unprocessed rows whose ParentSaleProductID equals this row's fldSaleProductID, recursing
	''' into each. Example: rows 1 (no parent), 2 (parent 1) and 3 (parent 2) give item 1 &gt;
	''' subitems &gt; item 2 &gt; subitems &gt; item 3. Children keep table row order, and each
	''' level rescans every row.
	''' </summary>
	Private Function BuildSaleItemsElementInternal(ByVal xdDocument As XmlDocument,
												   ByVal drSale As clsDbSales.clsDrSales,
												   ByVal dicProductWeightBased As Dictionary(Of String, Boolean),
												   ByVal dtSalesProducts As DataTable,
												   ByVal drSalesProduct As DataRow,
												   ByVal lstProcessedIDs As List(Of Integer)) As XmlElement

		'Build the current sale item element
		Dim xelThisItem As XmlElement = BuildSaleItemElement(xdDocument, drSalesProduct, dicProductWeightBased)

		'Add current sale product to processed list
		lstProcessedIDs.Add(CInt(drSalesProduct("fldSaleProductID")))

		'Build a list of new 'child' sale items
		Dim lstChildren As New List(Of XmlElement)

		'Find any new sub-items
		For Each drSaleProduct As DataRow In dtSalesProducts.Rows
			'If we haven't processed the product yet and we know it has a parent
			If Not lstProcessedIDs.Contains(CInt(drSaleProduct("fldSaleProductID"))) AndAlso Not drSaleProduct.IsNull("ParentSaleProductID") Then
				'If current sales product ID = the parents sales product ID
				If drSaleProduct("ParentSaleProductID") = drSalesProduct("fldSaleProductID") Then
					' The recursive call adds to the shared processed list. Later iterations of
					' this loop therefore skip rows already placed deeper in the tree, and this
					' row, marked before the scan, cannot be picked up again as a child.
					lstChildren.Add(BuildSaleItemsElementInternal(xdDocument, drSale, dicProductWeightBased, dtSalesProducts, drSaleProduct, lstProcessedIDs))
				End If
			End If
		Next

		'If we have any child prods then make the list
		If lstChildren.Count > 0 Then
			' The subitems wrapper is added only when at least one child exists, so leaf items
			' carry no empty subitems element.
			Dim xeSubItems As XmlElement = xdDocument.CreateElement("subitems")
			For Each xe As XmlElement In lstChildren
				xeSubItems.AppendChild(xe)
			Next

			'Insert into child sales item element
			xelThisItem.AppendChild(xeSubItems)
		End If

		'Return xml element for sale item
		Return xelThisItem
	End Function

	''' <summary>
	''' Totals are rebuilt from the item rows; discount, the tax override, paid and change come from
	''' the sale row. Example: items priced 100 and 50 with tax 10 and 5, and a sale tax total of
	''' 12. Then decTax is 15, the inclusion is 3, the subtotal written is 153, the tax written is
	''' 12, and the grand total is 165 minus the discount.
	''' </summary>
	Private Function BuildSaleTotalElement(ByVal xdDocument As XmlDocument, ByVal drSale As clsDbSales.clsDrSales) As XmlElement
		Dim xeTotal As XmlElement = xdDocument.CreateElement("saletotal")

		'Get sales products dataview
		Dim datSalesProducts As DataTable = clsDbSalesProducts.GetSaleItems(drSale.fldSaleID)

		' Decimal initialised with Nothing is zero, so the sums start from 0.
		Dim decSubTotal As Decimal = Nothing
		Dim decDiscounts As Decimal
		Dim decMarkdown As Decimal = Nothing
		Dim decTax As Decimal = Nothing
		Dim decTaxInclusion As Decimal = Nothing
		Dim decGrandTotal As Decimal

		For Each drSalesProduct As DataRow In datSalesProducts.Rows
			' Negative-quantity rows subtract their price from the subtotal. For example, a row
			' with quantity -1 and price 10 lowers the subtotal by 10.
			If drSalesProduct("fldSaleProductQuantity") >= 0 Then
				decSubTotal += CDec(drSalesProduct("fldSaleProductPrice"))
			Else
				decSubTotal -= CDec(drSalesProduct("fldSaleProductPrice"))
			End If
			decTax += CDec(drSalesProduct("fldSaleProductTax"))
			' CInt rounds fractional quantities to whole numbers, with halves going to even, so a
			' 0.5 quantity counts as 0 here.
			decMarkdown += CDec(drSalesProduct("fldSaleProductPriceOrg")) * CInt(drSalesProduct("fldSaleProductQuantity"))

		Next

		decDiscounts = modHelpers.RoundMoneyToWholeCents(drSale.fldSaleDiscount)

		' Computed before the tax override below, so it uses the summed item tax rather than the
		' sale's tax total.
		decGrandTotal = modHelpers.RoundMoneyToWholeCents((decSubTotal + decTax) - decDiscounts)

		' When the sale carries its own tax total, the difference from the item tax sum is moved
		' into the subtotal, and the sale's figure is written as the tax.
		If Not drSale.IsfldSaleTaxTotalNull Then
			decTaxInclusion = decTax - drSale.fldSaleTaxTotal
			decTax = drSale.fldSaleTaxTotal
		End If

		' Cash out is read from the payment transactions for this sale. The markdown written below
		' is the subtotal minus the sum of original price times quantity, so one item with an
		' original price of 60 sold at 50 gives -10.
		Dim decCashOut As Decimal = clsDbPosPaymentsTransaction.GetSaleTotal2(drSale.fldSaleID)
		'subtotal
		xeTotal.AppendChild(CreateTextElement(xdDocument, "subtotal", modHelpers.RoundMoneyToWholeCents(decSubTotal + decTaxInclusion)))

		'Discount
		xeTotal.AppendChild(CreateTextElement(xdDocument, "discount", decDiscounts))

		'Markdown
		xeTotal.AppendChild(CreateTextElement(xdDocument, "markdown", decSubTotal - decMarkdown))

		'Grand total
		xeTotal.AppendChild(CreateTextElement(xdDocument, "total", decGrandTotal))

		'Tax
		xeTotal.AppendChild(CreateTextElement(xdDocument, "tax", decTax))

		'Paid
		xeTotal.AppendChild(CreateTextElement(xdDocument, "paid", drSale.fldSaleMoneyReceived))

		'Change
		xeTotal.AppendChild(CreateTextElement(xdDocument, "change", modHelpers.RoundMoneyToFiveCents(drSale.fldSaleMoneyReceived - drSale.fldSaleGrandTotalEx)))

		'Cash Out
		xeTotal.AppendChild(CreateTextElement(xdDocument, "cashout", decCashOut))

		Return xeTotal
	End Function

	''' <summary>
	''' Writes every figure as given, in the same child order as BuildSaleTotalElement, with no
	''' rounding.
	''' </summary>
	Private Function BuildSaleTotalElementSample(ByVal xdDocument As XmlDocument,
										 ByVal decSubTotal As Decimal,
										 ByVal decDiscounts As Decimal,
										 ByVal decMarkdown As Decimal,
										 ByVal decGrandTotal As Decimal,
										 ByVal decTax As Decimal,
										 ByVal decPaid As Decimal,
										 ByVal decChange As Decimal,
										 ByVal decCashOut As Decimal) As XmlElement
		Dim xeTotal As XmlElement = xdDocument.CreateElement("saletotal")

		'subtotal
		xeTotal.AppendChild(CreateTextElement(xdDocument, "subtotal", decSubTotal))

		'Discount
		xeTotal.AppendChild(CreateTextElement(xdDocument, "discount", decDiscounts))

		'Markdown
		xeTotal.AppendChild(CreateTextElement(xdDocument, "markdown", decMarkdown))

		'Grand total
		xeTotal.AppendChild(CreateTextElement(xdDocument, "total", decGrandTotal))

		'Tax
		xeTotal.AppendChild(CreateTextElement(xdDocument, "tax", decTax))

		'Paid
		xeTotal.AppendChild(CreateTextElement(xdDocument, "paid", decPaid))

		'Change
		xeTotal.AppendChild(CreateTextElement(xdDocument, "change", decChange))

		'Cash Out
		xeTotal.AppendChild(CreateTextElement(xdDocument, "cashout", decCashOut))

		Return xeTotal
	End Function

	''' <summary>
	''' Builds one item element. A quantity of zero or more keeps the stored price, a negative
	''' quantity negates it, and the tax is added with its stored sign to give the inc-tax total.
	''' totalExTax, totalIncTax and tax are rounded to whole cents. Null columns read through DeNull
	''' fall back to empty text, a quantity of 1, or zero amounts.
	''' </summary>
	Private Function BuildSaleItemElement(ByVal xdDocument As XmlDocument,
									  ByVal drSalesProduct As DataRow,
									  ByVal dicProductWeightBased As Dictionary(Of String, Boolean)) As XmlElement
		Dim decPriceItem As Decimal
		Dim decTotalAmountItem As Decimal
		' The weight-based flag is resolved from the product code, the row's own flag and the
		' product lookup dictionary built once per sale.
		Dim blnIsWeightBased As Boolean = clsDbSalesProducts.GetWeightBased(CType(drSalesProduct("fldSaleProductCode"), String),
																	   drSalesProduct("fldSaleProductWeightBased"),
																	   dicProductWeightBased)

		Dim xeSaleItem As XmlElement = xdDocument.CreateElement("item")

		'Barcode
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "barcode", CStr(DeNull(drSalesProduct("fldProductEANBarcode"), ""))))

		'Code
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "code", CStr(DeNull(drSalesProduct("fldSaleProductCode"), ""))))

		'Description
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "description", CStr(DeNull(drSalesProduct("fldSaleProductDescription"), ""))))

		'Quantity
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "quantity", CDec(DeNull(drSalesProduct("fldSaleProductQuantity"), 1D))))

		'Weight
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "weight", CDec(DeNull(drSalesProduct("fldSaleProductWeight"), 0D))))

		If drSalesProduct("fldSaleProductQuantity") >= 0 Then
			decPriceItem = CDec(DeNull(drSalesProduct("fldSaleProductPrice"), 0D))
			decTotalAmountItem = CDec(DeNull(drSalesProduct("fldSaleProductPrice"), 0D)) + CDec(DeNull(drSalesProduct("fldSaleProductTax"), 0D))

		Else
			decPriceItem = -CDec(DeNull(drSalesProduct("fldSaleProductPrice"), 0D))
			decTotalAmountItem = -CDec(DeNull(drSalesProduct("fldSaleProductPrice"), 0D)) + CDec(DeNull(drSalesProduct("fldSaleProductTax"), 0D))
		End If

		'Weight-based?
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "productWeightBased", blnIsWeightBased))

		'Manual weight?
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "productManualWeight", CBool(drSalesProduct("fldSaleProductManualWeight"))))

		'Adjusted price?
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "productAdjustedPrice", CBool(drSalesProduct("fldSaleProductManualPrice"))))

		'Is Weight Calculated?
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "isWeightCalculated", CBool(drSalesProduct("IsWeightcalculated"))))


		'Price per item (ex-tax)
		Try
			If CDec(drSalesProduct("fldSaleProductQuantity")) <> 0 Then
				If blnIsWeightBased And CDec(drSalesProduct("fldSaleProductWeight")) > 0 Then
					Dim decWeight As Decimal = CDec(drSalesProduct("fldSaleProductWeight"))
					Dim decQty As Decimal = CDec(DeNull(drSalesProduct("fldSaleProductQuantity"), 1D))
					Dim decPrice As Decimal = decPriceItem
					Dim decPriceInc As Decimal = decTotalAmountItem
					Dim decWeightedPerUnit As Decimal = (decPrice / decQty) / decWeight
					Dim decWeightedPerUnitInc As Decimal = (decPriceInc / decQty) / decWeight
				Else
					Dim decQty As Decimal = CDec(DeNull(drSalesProduct("fldSaleProductQuantity"), 1D))
					Dim decPrice As Decimal = decPriceItem
					Dim decPriceInc As Decimal = decTotalAmountItem
					Dim decPerUnit As Decimal = decPrice / decQty
					Dim decPerUnitInc As Decimal = decPriceInc / decQty
				End If
			End If
		Catch
		End Try

		' The stored per-unit price is written as it is, with no rounding and no sign change for
		' negative quantities.
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "priceItemIncTax", CDec(DeNull(drSalesProduct("fldSaleProductPricePerUnit"), 0D))))

		'Total Price (ex-tax)
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "totalExTax", modHelpers.RoundMoneyToWholeCents(decPriceItem)))

		'Total Price (inc-tax)
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "totalIncTax", modHelpers.RoundMoneyToWholeCents(decTotalAmountItem)))

		'Tax Paid
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "tax", modHelpers.RoundMoneyToWholeCents(CDec(DeNull(drSalesProduct("fldSaleProductTax"), 0D)))))

		'Notes
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "notes", CStr(DeNull(drSalesProduct("Notes"), ""))))

		Return xeSaleItem
	End Function


	''' <summary>
	''' Every value is passed through unchanged, in the same child order as BuildSaleItemElement.
	''' </summary>
	Private Function BuildSaleItemElementSample(ByVal xdDocument As XmlDocument,
												ByVal strBarcode As String,
												ByVal strCode As String,
												ByVal strDescription As String,
												ByVal decQuantity As Decimal,
												ByVal decWeight As Decimal,
												ByVal blnWeightBased As Boolean,
												ByVal blnManualWeight As Boolean,
												ByVal blnManualPrice As Boolean,
												ByVal blnWeightCalculated As Boolean,
												ByVal decPriceItemIncTax As Decimal,
												ByVal decTotalExTax As Decimal,
												ByVal decTotalIncTax As Decimal,
												ByVal decTax As Decimal,
												ByVal strNotes As String) As XmlElement
		Dim xeSaleItem As XmlElement = xdDocument.CreateElement("item")

		'Barcode
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "barcode", strBarcode))

		'Code
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "code", strCode))

		'Description
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "description", strDescription))

		'Quantity
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "quantity", decQuantity))

		'Weight
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "weight", decWeight))

		'Weight-based?
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "productWeightBased", blnWeightBased))

		'Manual weight?
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "productManualWeight", blnManualWeight))

		'Adjusted price?
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "productAdjustedPrice", blnManualPrice))

		'Is Weight Calculated?
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "isWeightCalculated", blnWeightCalculated))

		'Price per item (inc-tax)
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "priceItemIncTax", decPriceItemIncTax))

		'Total Price (ex-tax)
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "totalExTax", decTotalExTax))

		'Total Price (inc-tax)
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "totalIncTax", decTotalIncTax))

		'Tax Paid
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "tax", decTax))

		'Notes
		xeSaleItem.AppendChild(CreateTextElement(xdDocument, "notes", strNotes))

		Return xeSaleItem
	End Function

	''' <summary>
	''' Only DBNull is replaced by the default; Nothing and every other value pass through
	''' untouched.
	''' </summary>
	Private Function DeNull(ByVal objSource As Object, ByVal objDefault As Object) As Object
		If TypeOf objSource Is DBNull Then
			Return objDefault
		Else
			Return objSource
		End If
	End Function

	''' <summary>
	''' Writes the sale's payments, skipping zero amounts, each with its id, payment-type name and
	''' amount. The name lookup covers every payment type that GetDataTable returns without
	''' arguments. Add throws if two rows share an ID, and an ID missing from the lookup throws when
	''' indexed.
	''' </summary>
	Private Function BuildPaymentsElement(ByVal xdDocument As XmlDocument, ByVal drSale As clsDbSales.clsDrSales) As XmlElement
		Dim drPayments As clsDbPayments.clsDrPayments
		Dim dicPaymentsNamesByID As New Dictionary(Of Long, String)
		Dim drSalesPayments As clsDbSalesPayments.clsDrSalesPayments
		Dim datPayments As clsDbPayments.clsDtPayments = clsDbPayments.GetDataTable()

		For Each drPayments In datPayments.Rows
			dicPaymentsNamesByID.Add(drPayments.fldPaymentID, drPayments.fldPaymentDescription)
		Next

		Dim xeRet As XmlElement = xdDocument.CreateElement("payments")
		Using datPaymentDetails As clsDbSalesPayments.clsDtSalesPayments = clsDbSalesPayments.GetDataTable(New SqlClient.SqlParameter("@fldSaleID", drSale.fldSaleID))
			For Each drSalesPayments In datPaymentDetails.Rows
				'Only process payments with amounts
				If drSalesPayments.fldPaymentAmount <> 0 Then
					' Negative amounts are kept; only exactly zero is dropped.
					Dim xePayment As XmlElement = xdDocument.CreateElement("payment")

					'Add basic elements to payment item
					'id
					xePayment.AppendChild(CreateTextElement(xdDocument, "id", drSalesPayments.fldPaymentID))

					'type
					xePayment.AppendChild(CreateTextElement(xdDocument, "type", dicPaymentsNamesByID(drSalesPayments.fldPaymentID)))

					'amount
					xePayment.AppendChild(CreateTextElement(xdDocument, "amount", drSalesPayments.fldPaymentAmount))

					xeRet.AppendChild(xePayment)
				End If
			Next
		End Using

		Return xeRet
	End Function

	''' <summary>
	''' Each sample amount creates a payment element only when it is non-zero, with fixed ids 1, 2
	''' and 3.
	''' </summary>
	Private Function BuildPaymentsElementSample(ByVal xdDocument As XmlDocument,
										ByVal decCash As Decimal,
										ByVal decEft As Decimal,
										ByVal decCheque As Decimal) As XmlElement
		Dim xePayment As XmlElement
		Dim xeReturn As XmlElement = xdDocument.CreateElement("payments")

		'cash
		If decCash <> 0 Then
			xePayment = xdDocument.CreateElement("payment")
			xePayment.AppendChild(CreateTextElement(xdDocument, "id", 1))
			xePayment.AppendChild(CreateTextElement(xdDocument, "type", "CASH"))
			xePayment.AppendChild(CreateTextElement(xdDocument, "amount", decCash))
			xeReturn.AppendChild(xePayment)
		End If

		'Card
		If decEft <> 0 Then
			xePayment = xdDocument.CreateElement("payment")
			xePayment.AppendChild(CreateTextElement(xdDocument, "id", 2))
			xePayment.AppendChild(CreateTextElement(xdDocument, "type", "EFTPOS"))
			xePayment.AppendChild(CreateTextElement(xdDocument, "amount", decEft))
			xeReturn.AppendChild(xePayment)
		End If

		'Cheque
		If decCheque <> 0 Then
			xePayment = xdDocument.CreateElement("payment")
			xePayment.AppendChild(CreateTextElement(xdDocument, "id", 3))
			xePayment.AppendChild(CreateTextElement(xdDocument, "type", "CHEQUE"))
			xePayment.AppendChild(CreateTextElement(xdDocument, "amount", decCheque))
			xeReturn.AppendChild(xePayment)
		End If

		Return xeReturn
	End Function

	''' <summary>
	''' Each non-empty stored transaction receipt becomes one receipt element holding the text as it
	''' is. Its line breaks survive the transform and become separate printed lines where they
	''' include CR.
	''' </summary>
	Private Function BuildReceiptsElement(ByVal xdDocument As XmlDocument, ByVal drSale As clsDbSales.clsDrSales) As XmlElement
		Dim xeReceipts As XmlElement = xdDocument.CreateElement("receipts")
		Using dtPayments As clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction = clsDbPosPaymentsTransaction.GetDataTable(New SqlClient.SqlParameter("@TransactionSaleID", drSale.fldSaleID))

			For Each drPayments As clsDbPosPaymentsTransaction.clsDrPosPaymentsTransaction In dtPayments.Rows
				If Not drPayments.IsTransactonReceiptNull() AndAlso Not String.IsNullOrEmpty(drPayments.TransactonReceipt) Then
					xeReceipts.AppendChild(CreateTextElement(xdDocument, "receipt", drPayments.TransactonReceipt))
				End If
			Next
		End Using

		Return xeReceipts
	End Function

	''' <summary>
	''' The sample receipt text ends in CR LF, giving one printed line followed by a break.
	''' </summary>
	Private Function BuildReceiptsElementSample(ByVal xdDocument As XmlDocument) As XmlElement
		Dim xeReceipts As XmlElement = xdDocument.CreateElement("receipts")

		xeReceipts.AppendChild(CreateTextElement(xdDocument, "receipt", "EFTPOS Receipt" + vbCrLf))

		Return xeReceipts
	End Function

	''' <summary>
	''' Copies POS settings from the Config table: every row whose key starts with "POS"
	''' (case-sensitive) and whose value is not null becomes a value element named by its key. Rows
	''' come in the order the query returns them, since it has no ORDER BY.
	''' </summary>
	Private Function BuildConfigElement(ByVal xdDocument As XmlDocument) As XmlElement
		Dim xeConfig As XmlElement = xdDocument.CreateElement("config")
		Dim xeConfigEntry As XmlElement
		Dim xaName As XmlAttribute
		Dim strSql As String

		Using cnnSql As New SqlClient.SqlConnection(ConnectionString)
			cnnSql.Open()

			strSql = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

			Using cmdSql As New SqlClient.SqlCommand(strSql, cnnSql)

				Using rdrSql As SqlClient.SqlDataReader = cmdSql.ExecuteReader
					Try
						Do While rdrSql.Read()
							If Not rdrSql.IsDBNull(rdrSql.GetOrdinal("fldConfigValue")) Then
								If CStr(rdrSql("fldConfigKey")).StartsWith("POS") Then
									xeConfigEntry = xdDocument.CreateElement("value")
									xaName = xdDocument.CreateAttribute("name")
									' The key is assigned from the reader's object value through
									' an implicit string conversion.
									xaName.Value = rdrSql("fldConfigKey")
									xeConfigEntry.Attributes.Append(xaName)
									xeConfigEntry.AppendChild(xdDocument.CreateTextNode(CStr(rdrSql("fldConfigValue"))))
									xeConfig.AppendChild(xeConfigEntry)
								End If
							End If
						Loop
					Finally
						' Always call Close when done reading
						rdrSql.Close()
					End Try
				End Using
			End Using
			cnnSql.Close()
		End Using

		Return xeConfig
	End Function

	''' <summary>
	''' Writes each receipt option as a value element named by the option, holding 1 or 0, in table
	''' row order. A null ReceiptOptionValue makes CBool throw.
	''' </summary>
	Private Function BuildOptionsElement(ByVal xdDocument As XmlDocument) As XmlElement
		Dim xeConfig As XmlElement = xdDocument.CreateElement("options")
		Dim xeConfigEntry As XmlElement
		Dim xaName As XmlAttribute

		For Each drConfig As DataRow In m_dtReceiptOptions.Rows
			'Create value element with name attribute
			xeConfigEntry = xdDocument.CreateElement("value")
			xaName = xdDocument.CreateAttribute("name")
			xaName.Value = CStr(drConfig("ReceiptOptionName"))
			xeConfigEntry.Attributes.Append(xaName)

			'Write bit value to element
			If CBool(drConfig("ReceiptOptionValue")) Then
				xeConfigEntry.AppendChild(xdDocument.CreateTextNode("1"))
			Else
				xeConfigEntry.AppendChild(xdDocument.CreateTextNode("0"))
			End If

			'Add to config payload
			xeConfig.AppendChild(xeConfigEntry)
		Next

		Return xeConfig
	End Function

	''' <summary>
	''' Four overloads give each element a single text child, and the argument's type picks the
	''' formatting. Integer arguments bind to the Long overload.
	''' </summary>
	Private Function CreateTextElement(ByVal xdDocument As XmlDocument, ByVal strName As String, ByVal strValue As String) As XmlElement
		Dim xe As XmlElement = xdDocument.CreateElement(strName)
		xe.AppendChild(xdDocument.CreateTextNode(strValue))

		Return xe
	End Function

	''' <summary>
	''' Writes 1 or 0 instead of True or False, matching BuildOptionsElement, so a stylesheet can
	''' test both the same way.
	''' </summary>
	Private Function CreateTextElement(ByVal xdDocument As XmlDocument, ByVal strName As String, ByVal blnValue As Boolean) As XmlElement
		Dim xe As XmlElement = xdDocument.CreateElement(strName)
		If blnValue Then
			xe.AppendChild(xdDocument.CreateTextNode("1"))
		Else
			xe.AppendChild(xdDocument.CreateTextNode("0"))
		End If

		Return xe
	End Function

	''' <summary>
	''' ToString uses the current culture and keeps the decimal's scale. For example, 200.0D gives
	''' "200.0", 110D gives "110", and a comma-decimal culture writes 226.65 as "226,65".
	''' </summary>
	Private Function CreateTextElement(ByVal xdDocument As XmlDocument, ByVal strName As String, ByVal decValue As Decimal) As XmlElement
		Dim xe As XmlElement = xdDocument.CreateElement(strName)
		xe.AppendChild(xdDocument.CreateTextNode(decValue.ToString()))

		Return xe
	End Function

	''' <summary>
	''' Written with Long.ToString, so the text is plain digits with a leading minus sign for
	''' negative values.
	''' </summary>
	Private Function CreateTextElement(ByVal xdDocument As XmlDocument, ByVal strName As String, ByVal lngLong As Long) As XmlElement
		Dim xe As XmlElement = xdDocument.CreateElement(strName)
		xe.AppendChild(xdDocument.CreateTextNode(lngLong.ToString()))

		Return xe
	End Function

	Private Function ConvertString(ByVal strUTF8 As String) As String
		Dim byteUTF8() As Byte = Text.Encoding.UTF8.GetBytes(strUTF8)
		Dim byteRet() As Byte
		Dim byteBOM() As Byte = Text.Encoding.UTF8.GetPreamble
		Dim intIndex As Integer
		Dim blnHasBOM As Boolean

		'Determine if the string has a BOM
		If byteUTF8.Length >= byteBOM.Length Then
			blnHasBOM = True
			For intIndex = 0 To byteBOM.Length - 1
				If byteUTF8(intIndex) <> byteBOM(intIndex) Then
					blnHasBOM = False
					Exit For
				End If
			Next
		End If

		If blnHasBOM Then
			ReDim byteRet(byteUTF8.Length - byteBOM.Length - 1)
			'Copy the array
			System.Array.Copy(byteUTF8, byteBOM.Length, byteRet, 0, byteUTF8.Length - byteBOM.Length)
		Else
			ReDim byteRet(byteUTF8.Length - 1)
			System.Array.Copy(byteUTF8, byteRet, byteUTF8.Length)
		End If

		'Decode the bytes as ASCII for the printer
		Return System.Text.Encoding.ASCII.GetString(byteRet)
	End Function

#End Region

End Class
