' Handles each barcode that the scanner delivers to the sales screen. It tests the data against a
' fixed sequence of formats and acts on the first one that matches: loyalty card, Eber QR code,
' gift card, invoice barcode, SMS order, sale transfer, markdown, and finally an ordinary product
' barcode. Most branches that change the sale go through m_smSaleManager and then rerun price
' breaks, row totals and the sale total before saving. The inactivity timeout is held off while a
' scan is processed, and UsesScanner is set back to True when handling ends. Data that matches
' nothing ends in the product-not-found popup.
Imports GalneVan.Style
Imports GalneVan.PosSync

Imports NordeZa.Eber.SDK
Imports Valtatia.Barcoding
Imports Valtatia.Logging
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports NordeZa.Eber.SDK.Entities
Imports System.Drawing.Drawing2D
Imports GalneVan.Models

Partial Public Class frmSaleSalesScreen
	Inherits SaleFormBase

#Region "Textbox Events"
	''' <summary>
	''' The order of the checks below decides which meaning a barcode gets when it could match more
	''' than one format. For example, data matching both the loyalty regex and the gift card regex
	''' is treated as a loyalty card, because that branch returns first. Moving a block changes how
	''' such barcodes are handled.
	''' </summary>
	Private Sub frmSaleSalesScreen_ScannerData(sender As Object, e As modPosEventArgs.ScannerEventArgs) _
			Handles Me.ScannerData
		' Scans are ignored without any message when the data is empty or no operator is logged
		' in, so nothing below needs to handle a missing operator.
		If Not String.IsNullOrEmpty(e.ScannerData) AndAlso g_strOperatorUserName IsNot Nothing Then
			' Both Using blocks stay open for the whole scan. The trace object records any
			' exception caught at the end, and the handle from tmTimeout keeps the screen timeout
			' disabled until the handle is disposed, even while popups wait for input.
			Using traceObj = New modPerformance.TraceObject()
				Using timeout = tmTimeout.AcquireDisableHandle()
					' These two values are filled only by the invoice regex branch. They are
					' declared here because the default-sale-account product branch further down
					' also reads them.
					Dim strInvoiceNumber As String = Nothing
					Dim decInvoiceAmount As Decimal

					' Logs the raw data and symbology before any branch runs, so every scan leaves
					' a log line even if it later fails or is rejected.
					Log.LogInfo("Scanner data: Scanned barcode " & e.ScannerData & " (" & e.Symbology.ToString() & ")")

					Try
						' Loyalty card matching is skipped entirely under the Loyaltyapp branding,
						' and an empty LoyaltyCardRegex also disables it.
						If Style.Branding <> BrandingEnum.Loyaltyapp Then
							If Not String.IsNullOrEmpty(Config.LoyaltyCardRegex) _
							   AndAlso Regex.IsMatch(e.ScannerData, Config.LoyaltyCardRegex) Then
								Dim pcsCard As PosLoyaltyCard

								' Try and find a loyalty card with this number in our database.
								Using conn = New SqlConnection(g_strConnectionString)
									conn.Open()
									' The card is looked up in the local database by the exact
									' scanned text on a short-lived connection. A Nothing result
									' means no card has that number.
									pcsCard = PosLoyaltyCard.LoadByCardNumber(e.ScannerData, conn, Nothing)
									conn.Close()
								End Using

								If pcsCard IsNot Nothing Then
									' A sale is created only when a card was found, so scanning an
									' unknown card on an empty screen does not start a new sale.
									MakeSureSaleExists()
								End If

								If pcsCard Is Nothing Then
									' When no sale exists yet, the null-conditional access and If
									' fall back to 0 as the sale ID. For example, with Sale =
									' Nothing the event reports sale 0.
									ApplicationMessager.OnLoyaltyCardNotFound(If(m_smSaleManager.Sale?.fldSaleID, 0))
								Else
									m_smSaleManager.CurrentLoyaltyCard = pcsCard
									ApplicationMessager.OnLoyaltyCardSelected(m_smSaleManager.Sale.fldSaleID, pcsCard, True)
								End If

								' This recalculate-and-save sequence (price breaks, row totals,
								' sale total, then SaveSale) is repeated in the same order after
								' every change in this handler. It also runs when the card was not
								' found.
								m_smSaleManager.UpdatePriceBreaks()
								m_smSaleManager.UpdateSaleRowTotals()
								m_smSaleManager.UpdateSaleTotal()
								m_smSaleManager.SaveSale(True)
								ClearInputs()

								' Return here stops a loyalty number from also being tried as a
								' gift card, invoice or product barcode.
								Return
							End If
						End If

						' The QR code is passed to the identify popup, which exposes the chosen
						' member through UserInfo. Cancelling the popup leaves the sale untouched
						' but still returns without trying any other format.
						If IsEberQrCode(e.ScannerData) Then
							Using frm = New frmPopupEberIdentify()
								frm.QrCode = e.ScannerData

								If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
									' The sale is recalculated and saved before the Eber user and
									' customer are assigned. Those assignments therefore reach the
									' sale only through whatever later save happens.
									MakeSureSaleExists()
									m_smSaleManager.UpdatePriceBreaks()
									m_smSaleManager.UpdateSaleRowTotals()
									m_smSaleManager.UpdateSaleTotal()
									m_smSaleManager.SaveSale(True)
									ClearInputs()

									' More importantly, set the selected Eber user.
									m_smSaleManager.EberUser = frm.UserInfo

									' Customer matching runs only when EberUseCustomer is on. It
									' tries two keys in turn: a generated customer code, then the
									' email address.
									If Config.EberUseCustomer Then
										' Try find a customer that matches, first by a custom customer code.
										Dim blnFoundCusomer As Boolean = False
										For Each cust In Cache.Customers
											' The generated code is "EBER" followed by the member
											' ID, so member ID 42 matches customer code "EBER42".
											' The first customer in the cache with that code wins.
											If cust.fldCustomerCode = ("EBER" & CStr(m_smSaleManager.EberUser.ID)) Then
												m_smSaleManager.CurrentSaleCustomer = cust
												blnFoundCusomer = True
												Exit For
											End If
										Next

										' If we didn't find our custom customer code, try finding a customer with
										' a matching email address instead.
										If Not blnFoundCusomer Then
											For Each cust In Cache.Customers
												If cust.fldCustomerEmail.Equals(m_smSaleManager.EberUser.Email,
													StringComparison.OrdinalIgnoreCase) Then
													m_smSaleManager.CurrentSaleCustomer = cust
													blnFoundCusomer = True
													Exit For
												End If
											Next
										End If

										' Add customer if we didn't find one and config allows auto add customers.
										If Not blnFoundCusomer AndAlso Config.EberUseCustomerAutoAdd Then
											' A new customer is built from the Eber member only
											' when neither key matched and EberUseCustomerAutoAdd
											' is on. Its code uses the same "EBER" + ID form, so
											' the next scan of this member finds it by code.
											Dim custNew = New DbPcsCustomer()
											Dim lstAddress = New List(Of String)

											custNew.fldCustomerCode = ("EBER" & CStr(m_smSaleManager.EberUser.ID))
											custNew.fldCustomerName = m_smSaleManager.EberUser.DisplayName
											custNew.fldCustomerEmail = m_smSaleManager.EberUser.Email
											custNew.fldCustomerTel = m_smSaleManager.EberUser.PhoneFormat
											custNew.fldCustomerCity = m_smSaleManager.EberUser.City
											custNew.fldCustomerState = m_smSaleManager.EberUser.State
											custNew.fldCustomerPostcode = m_smSaleManager.EberUser.PostalCode

											' Address;
											If Not String.IsNullOrEmpty(m_smSaleManager.EberUser.AddressUnit) Then
												' Address parts are prefixed U, F and B for unit,
												' floor and block, then joined with spaces. For
												' example, unit 3, floor 2 and address "Main St"
												' give "U3 F2 Main St". Empty parts are skipped.
												lstAddress.Add("U" & m_smSaleManager.EberUser.AddressUnit)
											End If
											If Not String.IsNullOrEmpty(m_smSaleManager.EberUser.AddressFloor) Then
												lstAddress.Add("F" & m_smSaleManager.EberUser.AddressFloor)
											End If
											If Not String.IsNullOrEmpty(m_smSaleManager.EberUser.AddressBlock) Then
												lstAddress.Add("B" & m_smSaleManager.EberUser.AddressBlock)
											End If
											If Not String.IsNullOrEmpty(m_smSaleManager.EberUser.Address) Then
												lstAddress.Add(m_smSaleManager.EberUser.Address)
											End If

											' If every address part is empty, the address field is
											' left unset rather than set to an empty string.
											If lstAddress.Count > 0 Then
												custNew.fldCustomerAddress = String.Join(" ", lstAddress)
											End If

											' Keeping sync info in notes field for now because we don't have
											' a ServerID column on the Customer tabel, which we should have
											' and probably will have in 2.38 so won't bother with the notes thing.

											Using conn = New SqlConnection(Settings.ConnectionString)
												conn.Open()

												' This save uses Settings.ConnectionString, while
												' the other lookups in this handler use
												' g_strConnectionString.
												custNew.Save(conn, Nothing)

												conn.Close()
											End Using

											' Adding the new customer to the cache lets the
											' code-matching loop above find it on later scans
											' without reloading the cache.
											Cache.Customers.Add(custNew)
											m_smSaleManager.CurrentSaleCustomer = custNew
										End If
									End If
								End If
							End Using

							Return
						End If

						' Check if the scanned barcode is a gift card.
						Dim prod As Product
						' The gift card format test needs both a non-empty GiftCardRegEx and a
						' match. If no product with code "GIFTCARD" is cached, the scan falls
						' through to the later checks instead of returning.
						If Not String.IsNullOrEmpty(Config.GiftCardRegEx) AndAlso
							Regex.IsMatch(e.ScannerData, Config.GiftCardRegEx) Then
							Log.LogInfo("Scanner data: Matches gift card code format")

							prod = Nothing
							If Cache.ProductsByCode.ContainsKey("GIFTCARD") Then
								prod = Cache.ProductsByCode("GIFTCARD")
							End If
							If prod IsNot Nothing Then
								' We have a gift card product. Check that this gift card 
								' hasn't already been added to the sale.
								If m_smSaleManager.DsSale IsNot Nothing AndAlso m_smSaleManager.DsSale.dtSaleLines IsNot Nothing Then
									' Before the dialog opens, each sale line is checked for a
									' GIFTCARD line whose stored card code equals the scanned
									' text, ignoring case. This stops the same physical card from
									' being sold twice in one sale.
									For Each r As dsSaleEntry.dtSaleLinesRow In m_smSaleManager.DsSale.dtSaleLines.Rows
										If r.ProductCode.Equals("GIFTCARD", StringComparison.OrdinalIgnoreCase) AndAlso
											Not r.IsMetaGiftCardCodeNull AndAlso
											r.MetaGiftCardCode.Equals(e.ScannerData, StringComparison.OrdinalIgnoreCase) Then

											' On a duplicate, the not-found sound plays and an
											' error popup is shown, and the handler returns
											' without opening the gift card dialog.
											AppSound.EmitProductNotFound()

											Using frm = New frmPopupMessage
												frm.IsError = True
												frm.Message = String.Format("The scanned gift card is already in the sale.{0}{1}Please try again with a different card.",
																			vbCrLf, vbCrLf)
												frm.ShowDialog(Me)
											End Using
											Return
										End If
									Next
								End If
								Using frm = New frmPopupGiftCard
									frm.Mode = frmPopupGiftCard.GiftCardMode.BuyingCard
									' The scanned text is passed as the card code, so the dialog
									' opens in buying mode with the card already identified.
									frm.Code = e.ScannerData
									If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
										MakeSureSaleExists()

										' Make sure the gift card has been selected. The UI process is very nice and 
										' user friendly, but it creates lots of situations where we need to handle things
										' dynamically/differently. So this is really to prevent exceptions when the user is
										' being a dick.
										If frm.GiftCard IsNot Nothing Then
											' Card codes longer than six characters are shortened
											' to their last six, prefixed with "...". For example,
											' "ABCDEFGH12" appears as "Gift Card (...EFGH12)" if
											' the product description is "Gift Card". Codes of six
											' or fewer characters are shown in full.
											Dim strGiftCardDesc As String = prod.Description & " (" &
																			If(frm.GiftCard.Code.Length > 6, "..." & frm.GiftCard.Code.Substring(frm.GiftCard.Code.Length - 6), frm.GiftCard.Code) &
																			")"

											' A variable card is sold at the amount entered in the
											' dialog, and a fixed card at its InitialValue. In
											' both cases quantity is 1 and weight 0.
											If frm.GiftCard.IsVariable Then
												m_smSaleManager.AddProduct(prod, Nothing, Nothing, strGiftCardDesc, 1, 0, frm.Amount,
																		   False, prod.Taxable, False, False, False, False, frm.GiftCard, pricePerUnitIncTax:=Nothing)
											Else
												m_smSaleManager.AddProduct(prod, Nothing, Nothing, strGiftCardDesc, 1, 0, frm.GiftCard.InitialValue,
																		   False, prod.Taxable, False, False, False, False, frm.GiftCard, pricePerUnitIncTax:=Nothing)
											End If

											MaybeHandleProductOptionSelection(prod)

										End If

										' The recalculation runs even when the dialog returned OK
										' without a card, so totals are refreshed either way.
										m_smSaleManager.UpdatePriceBreaks()
										m_smSaleManager.UpdateSaleRowTotals()
										m_smSaleManager.UpdateSaleTotal()
										m_smSaleManager.SaveSale(True)
										ClearInputs()
										UpdateFormState()
										CheckOperatorInstantTimeout()
									End If
								End Using
								Return
							End If
						End If

						If Not String.IsNullOrEmpty(Config.DefaultSaleAccountProduct) Then
							' Matches two runs of digits separated by one space, such as "10452
							' 12345". The first run is the invoice number and the second is the
							' amount in cents.
							Dim rx = New Regex("^([0-9]+) ([0-9]+)$", RegexOptions.Compiled)
							Dim rxMatch = rx.Match(e.ScannerData)
							If rxMatch.Success Then
								' Any data matching this shape is claimed as an invoice barcode
								' once DefaultSaleAccountProduct is configured. If that product
								' cannot be resolved, an error message is shown and the scan is
								' not tried as anything else.
								prod = BarcodeSearch.GetDefaultSaleAccountProduct()
								If prod IsNot Nothing Then
									strInvoiceNumber = rxMatch.Groups(1).Value

									' The second group is read as cents: "12345" becomes 123.45.
									' If parsing fails, the invoice number is cleared, which sends
									' the flow to the manual invoice popup below.
									If Not Decimal.TryParse(rxMatch.Groups(2).Value, decInvoiceAmount) Then
										strInvoiceNumber = Nothing
									Else
										decInvoiceAmount = decInvoiceAmount / 100
									End If

									' UsesScanner is turned off while message boxes or popups may
									' be shown. The Finally block at the end turns it back on.
									UsesScanner = False
									MakeSureSaleExists()

									' A sale holds at most one invoice. If fldSaleInvoiceNumber is
									' already set, the scan is refused with a message.
									If String.IsNullOrEmpty(m_smSaleManager.Sale.fldSaleInvoiceNumber) Then
										If strInvoiceNumber IsNot Nothing Then
											m_smSaleManager.Sale.fldSaleInvoiceNumber = strInvoiceNumber

											' The invoice line is added with quantity 1 at the
											' scanned amount, with allowOverrides and
											' setPriceManually set. The same amount is passed as
											' the inc-tax unit price.
											m_smSaleManager.AddProduct(prod, Nothing, Nothing,
																	   prod.Description & " (Invoice #" & strInvoiceNumber & ")",
																	   1, 0, decInvoiceAmount, False, prod.Taxable, allowOverrides:=True,
																	   setPriceManually:=True, pricePerUnitIncTax:=decInvoiceAmount)

											MaybeHandleProductOptionSelection(prod)

											m_smSaleManager.UpdatePriceBreaks()
											m_smSaleManager.UpdateSaleRowTotals()
											m_smSaleManager.UpdateSaleTotal()
											m_smSaleManager.SaveSale(True)
											UpdateFormState()
											CheckOperatorInstantTimeout()
										Else
											' When the amount could not be parsed, the invoice
											' popup supplies the number, weight and amount
											' instead. Cancelling it adds nothing.
											Using frm = New frmPopupInvoice
												If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
													m_smSaleManager.Sale.fldSaleInvoiceNumber = frm.InvoiceNumber

													m_smSaleManager.AddProduct(prod, Nothing, Nothing,
																			   prod.Description & " (Invoice #" & frm.InvoiceNumber & ")",
																			   1, pricePerBaseUnit:=frm.InvocieWeight,
																			   price:=frm.InvocieAmount, applyPrice:=False, applyTax:=prod.Taxable,
																			   allowOverrides:=True, setPriceManually:=True, pricePerUnitIncTax:=frm.InvocieAmount)

													MaybeHandleProductOptionSelection(prod)

													m_smSaleManager.UpdatePriceBreaks()
													m_smSaleManager.UpdateSaleRowTotals()
													m_smSaleManager.UpdateSaleTotal()
													m_smSaleManager.SaveSale(True)
													UpdateFormState()
													CheckOperatorInstantTimeout()
												End If
											End Using
										End If
									Else
										MsgBox("Cannot add more than once invoice to a sale. Please remove the other invoive before adding a new one.", MsgBoxStyle.Critical,
											   "Invoice")
									End If
									ClearInputs()
								Else
									MessageBox.Show(Me, "Sorry, you cannot scan invoice barcodes, because the ""DefaultSaleAccountProduct"" configuration is not set.",
													"Invoice Barcode", MessageBoxButtons.OK, MessageBoxIcon.Error)
								End If
								Return
							End If
						End If

						If Config.EnableSMSLoadOrder Then
							' The SMS order regex is built from configuration on every scan.
							Dim rx = New Regex(Config.SMSLoadOrderRegex, RegexOptions.Compiled)
							Dim rxMatch = rx.Match(e.ScannerData)
							If rxMatch.Success Then
								Dim intOrderID As Integer

								' In pick-at-POS mode, an order may be added to a sale that
								' already has lines, but only one SMS order per sale is allowed,
								' and the operator must confirm the import. In the other mode, the
								' sale must have no lines at all.
								If Config.EnableSMSLoadOrderPickAtPos Then
									UsesScanner = False

									' Check that we don't have more than a single SMS order in this sale.
									If m_smSaleManager.Sale IsNot Nothing AndAlso m_smSaleManager.Sale.SmsOrderID.HasValue Then
										MessageBox.Show(g_objDisplayManager.PrimaryForm, "You have already scanned an SMS order into this sale. Only one SMS order can be imported to a sale at a time.",
														"Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
										UsesScanner = True
										Return
									End If

									If MessageBox.Show(g_objDisplayManager.PrimaryForm, "SMS order scanned. Do you want to import this order?", "Import Order", MessageBoxButtons.YesNo,
												  MessageBoxIcon.Question) <> DialogResult.Yes Then
										UsesScanner = True
										Return
									End If

									UsesScanner = True
								Else
									If m_smSaleManager.Sale IsNot Nothing AndAlso m_smSaleManager.DsSale.dtSaleLines.Count > 0 Then
										UsesScanner = False
										MessageBox.Show(g_objDisplayManager.PrimaryForm, "Sorry, you must complete or clear this sale if you want to load a new order.",
														"Load Order", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
										UsesScanner = True
										Return
									End If

								End If

								Dim strOrderID As String = Nothing
								' Groups are searched from the last to the first, and the first
								' successful one found gives the order ID. For example, a pattern
								' with one capture group matching "ORD123" yields group 1's "123".
								' With no capture groups, group 0 (the whole match) is used.
								For i = rxMatch.Groups.Count() - 1 To 0 Step -1
									If rxMatch.Groups(i).Success Then
										strOrderID = rxMatch.Groups(i).Value
										Exit For
									End If
								Next

								' If the captured text is not a valid integer, no order is loaded,
								' but the handler still returns, so the scan is not tried as a
								' product.
								If Integer.TryParse(strOrderID, intOrderID) Then
									LoadSmsOrder(intOrderID)
								End If
								Return
							End If
						End If

						If Config.EnableSaleTransfer Then
							Dim rx = New Regex(Config.SaleTransferBarcodeRegex, RegexOptions.Compiled)
							Dim rxMatch = rx.Match(e.ScannerData)
							If rxMatch.Success Then
								Dim lngSaleID As Long
								Dim strSaleID As String = Nothing
								Dim pcsSale As DbPcsSale

								' A sale can be transferred in only when the current sale has no
								' lines. An existing sale with zero lines does not block the
								' transfer.
								If m_smSaleManager.Sale IsNot Nothing AndAlso m_smSaleManager.DsSale.dtSaleLines.Count > 0 Then
									UsesScanner = False
									MessageBox.Show(g_objDisplayManager.PrimaryForm, "Sorry, you must complete or clear this sale if you want to load a new sale.",
													"Transfer Sale", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
									UsesScanner = True
									Return
								End If

								Debug.Print("Did sale scan")
								' The sale ID is taken from the last successful regex group, using
								' the same rule as for SMS orders.
								For i = rxMatch.Groups.Count() - 1 To 0 Step -1
									If rxMatch.Groups(i).Success Then
										strSaleID = rxMatch.Groups(i).Value
										Exit For
									End If
								Next

								If Long.TryParse(strSaleID, lngSaleID) Then
									Using conn = New SqlConnection(g_strConnectionString)
										conn.Open()
										' The sale record is read straight from the database
										' before any check, so the completed-state test below uses
										' current data.
										pcsSale = DbPcsSale.LoadByID(lngSaleID, conn, Nothing)
										conn.Close()
									End Using

									If pcsSale Is Nothing Then
										MessageBox.Show(Me, "Scanned sale transfer barcode was not found; sale does not exist.", "Sale Transfer", MessageBoxButtons.OK,
														MessageBoxIcon.Error)
										Return
									End If
									' A null completion flag is treated as not complete, so only a
									' stored True blocks the load.
									If pcsSale.fldSaleComplete.HasValue Then
										If pcsSale.fldSaleComplete.Value Then
											MessageBox.Show(Me, "Scanned sale transfer barcode is already complete and cannot be loaded.", "Sale Transfer",
															MessageBoxButtons.OK, MessageBoxIcon.Error)
											Return
										End If
									End If

									' If all checks out, we first unload any sale that is already loaded. We don't need to worry
									' if the other sale being loaded has up-to-date data since we're not actually loading a cached
									' sale, but have retrieved the latest data from the server.
									UnloadSaleInternal(True)

									' The existing sale is unloaded before RequestSaleLoad is
									' called. If the request is refused, the screen is left
									' without a sale and only an error is shown.
									If RequestSaleLoad(lngSaleID) Then
										' Load the sale data that we loo loaded from the server.
										LoadSaleFromSaleRecord(pcsSale)
									Else
										MessageBox.Show(Me, "Could not transfer sale to this POS machine. Sale may no longer exist or be in a state that disallows transfer.", "Sale Transfer",
														MessageBoxButtons.OK, MessageBoxIcon.Error)
									End If
								End If

								Return
							End If
						End If

						' Any exception thrown while decoding is swallowed and treated as an
						' undecodable barcode. Such scans end in the not-found popup that shows
						' the raw scanned text.
						Dim bcData As BarcodeData
						Try
							bcData = BarcodeData.DecodeBarcode(e.ScannerData, e.Symbology)
						Catch
							bcData = Nothing
						End Try

						' A markdown barcode adjusts the sale instead of adding a product. This
						' branch reads bcData.Price.Value without a null check and passes
						' IsPercentage to tell AddMarkDown how to read the value.
						If bcData IsNot Nothing AndAlso bcData.IsMarkDown Then
							'Is this a mark down
							Log.LogInfo("Scanner data: Applying markdown")
							AddMarkDown(bcData.Price.Value, bcData.IsPercentage)
							ClearInputs()

							m_smSaleManager.UpdatePriceBreaks()
							m_smSaleManager.UpdateSaleRowTotals()
							m_smSaleManager.UpdateSaleTotal()
							m_smSaleManager.SaveSale(True)
							Return
						End If

						If bcData IsNot Nothing Then
							' A "Normal" Item
							prod = bcData.Product
							If prod IsNot Nothing Then
								Log.LogInfo("Scanner data: Product is " & prod.ProductCode & " - " & prod.Description)

								Dim spec As Special
								' The active special for the product code, if any, is fetched once
								' here. Several pricing branches below use its inc-tax price in
								' place of the product's ex-tax price.
								If Cache.SpecialsByCode.ContainsKey(prod.ProductCode) Then
									spec = Cache.SpecialsByCode(prod.ProductCode)
								Else
									spec = Nothing
								End If

								' A product barcode that resolves to the gift card product opens
								' the dialog in buying mode with no code filled in. In this path,
								' the duplicate check runs after the dialog, against the card
								' chosen in it.
								If prod.ProductCode.ToUpper.Equals("GIFTCARD") Then
									UsesScanner = False

									'Handle Gift Card
									Using frm = New frmPopupGiftCard
										frm.Mode = frmPopupGiftCard.GiftCardMode.BuyingCard
										If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
											If m_smSaleManager.DsSale IsNot Nothing AndAlso m_smSaleManager.DsSale.dtSaleLines IsNot Nothing Then
												For Each r As dsSaleEntry.dtSaleLinesRow In m_smSaleManager.DsSale.dtSaleLines.Rows
													If frm.GiftCard IsNot Nothing AndAlso
														r.ProductCode.Equals("GIFTCARD", StringComparison.OrdinalIgnoreCase) AndAlso
														Not r.IsMetaGiftCardCodeNull AndAlso
														r.MetaGiftCardCode.Equals(frm.GiftCard.Code, StringComparison.OrdinalIgnoreCase) Then

														AppSound.EmitProductNotFound()

														Using frmMsg = New frmPopupMessage
															frmMsg.IsError = True
															frmMsg.Message = String.Format("The scanned gift card is already in the sale.{0}{1}Please try again with a different card.",
																		vbCrLf, vbCrLf)
															frmMsg.ShowDialog(Me)
														End Using
														Return
													End If
												Next
											End If


											MakeSureSaleExists()

											' Make sure the gift card has been selected. The UI process is very nice and 
											' user friendly, but it creates lots of situations where we need to handle things
											' dynamically/differently. So this is really to prevent exceptions when the user is
											' being a dick.
											If frm.GiftCard IsNot Nothing Then
												' The same last-six-character shortening is used
												' here as in the gift card regex branch.
												Dim strGiftCardDesc As String = prod.Description & " (" &
																				If(frm.GiftCard.Code.Length > 6, "..." & frm.GiftCard.Code.Substring(frm.GiftCard.Code.Length - 6), frm.GiftCard.Code) &
																				")"

												If frm.GiftCard.IsVariable Then
													m_smSaleManager.AddProduct(prod, Nothing, Nothing, strGiftCardDesc, 1, 0, frm.Amount,
															False, prod.Taxable, False, False, False, False, frm.GiftCard, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
												Else
													m_smSaleManager.AddProduct(prod, Nothing, Nothing, strGiftCardDesc, 1, 0, frm.GiftCard.InitialValue,
															   False, prod.Taxable, False, False, False, False, frm.GiftCard, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
												End If

												MaybeHandleProductOptionSelection(prod)

											End If

											m_smSaleManager.UpdatePriceBreaks()
											m_smSaleManager.UpdateSaleRowTotals()
											m_smSaleManager.UpdateSaleTotal()
											m_smSaleManager.SaveSale(True)
											ClearInputs()
											UpdateFormState()
											CheckOperatorInstantTimeout()
										End If
									End Using
								ElseIf prod.ProductCode.ToUpper.Equals("ADDGIFTCARD") Then
									' A top-up product opens the dialog in ToppingUpCard mode. The
									' line gets no custom description, and the card is not checked
									' against existing lines.
									UsesScanner = False

									'Handle Gift Card
									Using frm = New frmPopupGiftCard
										frm.Mode = frmPopupGiftCard.GiftCardMode.ToppingUpCard
										If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
											MakeSureSaleExists()

											' Make sure the gift card has been selected. The UI process is very nice and 
											' user friendly, but it creates lots of situations where we need to handle things
											' dynamically/differently. So this is really to prevent exceptions when the user is
											' being a dick.
											If frm.GiftCard IsNot Nothing Then
												If frm.GiftCard.IsVariable Then
													m_smSaleManager.AddProduct(prod, Nothing, Nothing, Nothing, 1, 0, frm.Amount,
															   False, prod.Taxable, False, False, False, False, frm.GiftCard, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
												Else
													m_smSaleManager.AddProduct(prod, Nothing, Nothing, Nothing, 1, 0, frm.GiftCard.InitialValue,
														   False, prod.Taxable, False, False, False, False, frm.GiftCard, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
												End If

												MaybeHandleProductOptionSelection(prod)

											End If

											m_smSaleManager.UpdatePriceBreaks()
											m_smSaleManager.UpdateSaleRowTotals()
											m_smSaleManager.UpdateSaleTotal()
											m_smSaleManager.SaveSale(True)
											ClearInputs()
											UpdateFormState()
											CheckOperatorInstantTimeout()
										End If
									End Using
								ElseIf prod.Barcode = Config.DefaultSaleAccountProduct Then
									UsesScanner = False
									MakeSureSaleExists()

									If String.IsNullOrEmpty(m_smSaleManager.Sale.fldSaleInvoiceNumber) Then
										If strInvoiceNumber IsNot Nothing Then
											m_smSaleManager.Sale.fldSaleInvoiceNumber = strInvoiceNumber

											m_smSaleManager.AddProduct(prod, Nothing, Nothing, prod.Description & " (Invoice #" & strInvoiceNumber & ")",
																	   1, 0, decInvoiceAmount, False, prod.Taxable, allowOverrides:=True,
																	   setPriceManually:=True, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)

											MaybeHandleProductOptionSelection(prod)

											m_smSaleManager.UpdatePriceBreaks()
											m_smSaleManager.UpdateSaleRowTotals()
											m_smSaleManager.UpdateSaleTotal()
											m_smSaleManager.SaveSale(True)
											UpdateFormState()
											CheckOperatorInstantTimeout()
										Else
											Using frm = New frmPopupInvoice
												If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
													m_smSaleManager.Sale.fldSaleInvoiceNumber = frm.InvoiceNumber

													m_smSaleManager.AddProduct(prod, Nothing, Nothing, prod.Description & " (Invoice #" & frm.InvoiceNumber & ")",
																			1, pricePerBaseUnit:=frm.InvocieWeight,
																			price:=frm.InvocieAmount, applyPrice:=False, applyTax:=prod.Taxable,
																			allowOverrides:=True, setPriceManually:=True, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)

													MaybeHandleProductOptionSelection(prod)

													m_smSaleManager.UpdatePriceBreaks()
													m_smSaleManager.UpdateSaleRowTotals()
													m_smSaleManager.UpdateSaleTotal()
													m_smSaleManager.SaveSale(True)
													UpdateFormState()
													CheckOperatorInstantTimeout()
												End If
											End Using
										End If
									Else
										MsgBox("Cannot add more than once invoice to a sale. Please remove the other invoive before adding a new one.", MsgBoxStyle.Critical,
											   "Invoice")
									End If
									ClearInputs()
								ElseIf bcData.Weight IsNot Nothing Then
									'Variable Measure Quantity: i.e kgs, mtr
									MakeSureSaleExists()
									' For weight barcodes, a price encoded in the barcode takes
									' precedence. Otherwise weight-based products are priced as
									' unit price times weight: for example, a special at 4.00 with
									' weight 1.5 gives 6.00. Without a special, the ex-tax price
									' times weight is used.
									If bcData.Price IsNot Nothing Then
										m_smSaleManager.AddProduct(prod, Nothing, bcData.OriginalBarcode, Nothing, 1, bcData.Weight.Value,
																   bcData.Price.Value, True, prod.Taxable, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
									ElseIf prod.WeightBased Then
										If spec IsNot Nothing Then
											m_smSaleManager.AddProduct(prod, Nothing, bcData.OriginalBarcode, Nothing, 1, bcData.Weight.Value,
																	   spec.PriceIncTax * bcData.Weight.Value, True, applyTax:=True,
																	   isSpecial:=True, isBarcodeScan:=True, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
										Else
											m_smSaleManager.AddProduct(prod, Nothing, bcData.OriginalBarcode, Nothing, 1, bcData.Weight.Value,
																   prod.PricePerUnitExTax * bcData.Weight.Value, True, isBarcodeScan:=True, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
										End If
									Else
										' A product that is not weight-based still records the
										' barcode weight, but the special or ex-tax unit price is
										' passed unmultiplied.
										If spec IsNot Nothing Then
											m_smSaleManager.AddProduct(prod, Nothing, bcData.OriginalBarcode, Nothing, 1, bcData.Weight.Value, spec.PriceIncTax, True,
												True, isSpecial:=True, isBarcodeScan:=True, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
										Else
											' The inc-tax unit price comes from the barcode when
											' present, otherwise from the product, so this call
											' always receives a value.
											Dim pricePerUnitIncTax As Decimal = If(bcData.PricePerUnitIncTax, prod.PricePerUnitIncTax)
											m_smSaleManager.AddProduct(prod, Nothing, bcData.OriginalBarcode, Nothing, 1, bcData.Weight.Value,
																   prod.PricePerUnitExTax, True, False, isBarcodeScan:=True, pricePerUnitIncTax:=pricePerUnitIncTax)
										End If
									End If

									MaybeHandleProductOptionSelection(prod)

									m_smSaleManager.UpdatePriceBreaks()
									m_smSaleManager.UpdateSaleRowTotals()
									m_smSaleManager.UpdateSaleTotal()
									m_smSaleManager.SaveSale(True)

									UpdateFormState()
									CheckOperatorInstantTimeout()
								ElseIf bcData.Quantity IsNot Nothing Then
									' if we contain a Qunatity (as in Units) with no Weight
									' then it is a Fixed Weight Product
									MakeSureSaleExists()

									' A barcode price is the total, divided by the quantity, e.g.
									' 12.00 for 3 gives 4.00. Without one, the special's inc-tax
									' price, then the product's ex-tax price, is the unit price.
									' Tax is applied per the product only when the
									' barcode gave a price; otherwise it is applied only for a
									' special. Convert.ToInt32 rounds a fractional quantity to the
									' nearest even integer at .5.
									m_smSaleManager.AddProduct(prod, Nothing, Nothing, Nothing, Convert.ToInt32(bcData.Quantity.Value), 0.0D,
																	   If(bcData.Price / bcData.Quantity.Value, If(spec?.PriceIncTax, prod.PricePerUnitExTax)), False,
																	   If(bcData.Price IsNot Nothing, prod.Taxable, spec IsNot Nothing), False, False, False, False, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)

									MaybeHandleProductOptionSelection(prod)

									m_smSaleManager.UpdatePriceBreaks()
									m_smSaleManager.UpdateSaleRowTotals()
									m_smSaleManager.UpdateSaleTotal()
									m_smSaleManager.SaveSale(True)
									UpdateFormState()
									CheckOperatorInstantTimeout()
								Else
									' If we don't got a Unit or Weight relative to the product determine what to do then add it to the sale.
									MakeSureSaleExists()

									' Weight is derived from the barcode price when the product is
									' weight-based and EnableWeightCalcFromPrice is on.
									If Config.EnableWeightCalcFromPrice AndAlso prod.WeightBased AndAlso bcData.Price IsNot Nothing Then
										Dim barcodeWeight As Decimal
										' For example, a taxable product, a 10.00 barcode price, a
										' barcode inc-tax unit price of 11.00 and a tax rate of
										' 0.10 give an ex-tax price of 10.00 and a weight of 1.0.
										' With no barcode unit price, the product's ex-tax price
										' is the divisor. At 0.01 or below, the weight is set to
										' 0, which also avoids dividing by a near-zero price.
										If prod.PricePerUnitExTax > 0.01 Then
											Dim decPrice = bcData.Price.Value
											Dim priceExTax = If(prod.Taxable, bcData.PricePerUnitIncTax / (1 + Config.TaxRate), bcData.PricePerUnitIncTax)
											barcodeWeight = decPrice / If(priceExTax, prod.PricePerUnitExTax)
										Else
											barcodeWeight = 0
										End If

										m_smSaleManager.AddProduct(prod, Nothing, bcData.OriginalBarcode, Nothing, 1, barcodeWeight,
																		   bcData.Price.Value, True, prod.Taxable, True, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
									Else
										' The barcode price is used with the product's fixed
										' weight unless IgnoreVariableMeasure is set. Otherwise
										' the special's inc-tax price or the product's ex-tax
										' price is used.
										If bcData.Price IsNot Nothing AndAlso Not prod.IgnoreVariableMeasure Then
											m_smSaleManager.AddProduct(prod, Nothing, bcData.OriginalBarcode, Nothing, 1, prod.FixWeight,
																	   bcData.Price.Value, False, prod.Taxable, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
										ElseIf spec IsNot Nothing Then
											m_smSaleManager.AddProduct(prod, Nothing, bcData.OriginalBarcode, Nothing, 1, prod.FixWeight,
																	   spec.PriceIncTax, False, True, isSpecial:=True, isBarcodeScan:=True, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
										Else
											m_smSaleManager.AddProduct(prod, Nothing, bcData.OriginalBarcode, Nothing, 1, prod.FixWeight,
																	   prod.PricePerUnitExTax, False, pricePerUnitIncTax:=bcData.PricePerUnitIncTax)
										End If
									End If

									MaybeHandleProductOptionSelection(prod)

									m_smSaleManager.UpdatePriceBreaks()
									m_smSaleManager.UpdateSaleRowTotals()
									m_smSaleManager.UpdateSaleTotal()
									m_smSaleManager.SaveSale(True)
									UpdateFormState()
									CheckOperatorInstantTimeout()
								End If
								' Inputs are cleared after every product branch, including
								' cancelled gift card dialogs, before returning.
								ClearInputs()
								Return
							End If

							' Item not found.
							ApplicationMessager.OnSaleScanProductNotOnFile()

							' The barcode decoded, but no product matched it. The popup shows the
							' decoded original barcode rather than the raw scanner text.
							Using frm As New frmPopupProductNotFound(bcData.OriginalBarcode)
								frm.ShowDialog(g_objDisplayManager.PrimaryForm)
							End Using

						Else
							' Item not found.
							ApplicationMessager.OnSaleScanProductNotOnFile()

							Using frm As New frmPopupProductNotFound(e.ScannerData)
								frm.ShowDialog(g_objDisplayManager.PrimaryForm)
							End Using
						End If

					Catch ex As Exception
						' Exceptions are recorded on the trace object and then passed to
						' HandleError, so a failing scan does not propagate out of the event.
						traceObj.Exception(ex)
						HandleError(ex)
					Finally
						' Restoring UsesScanner here covers every return and exception path,
						' including branches that turned it off and returned early.
						UsesScanner = True
					End Try
				End Using
			End Using
		End If

	End Sub

#End Region

End Class
