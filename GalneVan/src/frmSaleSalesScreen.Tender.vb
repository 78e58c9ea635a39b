' Runs checkout for the current sale. It first stamps the sale as in tender, using this terminal's
' name and the database server's UTC time, then recalculates and saves it. It then branches on the
' grand total. An exact zero only needs a confirmation, and every payment type is recorded at
' zero. Any other total, refunds included, goes through the tender popup, which collects payments,
' surcharges and change. After confirmation, both branches lock in price-break prices, create,
' activate or recharge gift cards, and save. They then detach the sale from the manager and
' complete it by ID, offer receipts and reset the screen; cancelling either dialog clears the
' in-tender marker instead.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Valtatia.Controls.LoadingAnimation
Imports Valtatia.EberApi
Imports Valtatia.ExLabel.SDK
Imports Valtatia.EmailTemplate
Imports Valtatia.Logging
Imports Valtatia.LoyaltyAppApi
Imports Valtatia.POS.ReceiptEntities
Imports Valtatia.PropertyGridEditors
Imports Microsoft.PointOfService
Imports GalneVan.dsPos
Imports GalneVan.dsSaleEntry
Imports System.Data.Common
Imports Valtatia.HardwareInterface.Client

Partial Public Class frmSaleSalesScreen

	Inherits SaleFormBase


	''' <summary>
	''' Runs one tender attempt end to end. It returns early when there is no current sale, and it
	''' reports then rethrows any exception.
	''' </summary>
	Private Sub DoTender()

		' The trace object is told about any exception in the Catch below before it is rethrown.
		Using tp = New modPerformance.TraceObject()

			' The screen timeout stays disabled for the whole tender, including modal popups. The
			' handle is released when the Using ends, also on exceptions.
			Using timeout = tmTimeout.AcquireDisableHandle()

				Try
					' Scanner input is off while tendering. The Finally below turns it back on for
					' every exit path, including Exit Sub and rethrown exceptions.
					UsesScanner = False
					Dim dtEnd As Date
					Dim lngSaleID As Long
					Dim strCustomerEmail As String
					' With no current sale nothing is stamped or saved; the Exit Sub still passes
					' through the Finally.
					If m_smSaleManager.Sale IsNot Nothing Then
						Using objConnection As New SqlConnection(g_strConnectionString)
							objConnection.Open()
							' The in-tender timestamp is taken from the database server's UTC
							' clock, not from this machine's clock.
							Dim query As String = "SELECT GETUTCDATE();"
							Using cmd As New SqlCommand(query, objConnection)
								dtEnd = CDate(cmd.ExecuteScalar())
							End Using
							objConnection.Close()
						End Using
						' The in-tender marker holds this terminal's name; both cancel branches
						' reset it and its timestamp to Nothing.
						m_smSaleManager.Sale.fldSaleInTender = Settings.TerminalName
						m_smSaleManager.Sale.SaleInTenderTimestampUtc = dtEnd
						' If no loyalty card is attached, the null-conditional yields Nothing and
						' the sale's card ID is cleared.
						m_smSaleManager.Sale.LoyaltyCardID = m_smSaleManager.CurrentLoyaltyCard?.CardID
					Else
						Exit Sub
					End If

					' Price breaks, then row totals, then the sale total are recomputed in that
					' order and saved, so the total read next reflects all three.
					m_smSaleManager.UpdatePriceBreaks()

					m_smSaleManager.UpdateSaleRowTotals()
					m_smSaleManager.UpdateSaleTotal()
					m_smSaleManager.SaveSale(True)

					' Reading .Value throws if the grand total is null; the Catch below reports
					' and rethrows that.
					Dim decSaleTotal As Decimal = m_smSaleManager.Sale.fldSaleGrandTotalEx.Value

					ApplicationMessager.OnSaleInPayment(m_smSaleManager.Sale.fldSaleID, decSaleTotal)

					Log.LogInfo($"Performing tender. SaleID={m_smSaleManager.Sale.fldSaleID}, Total={decSaleTotal}")

					Dim arySurcharges As frmPopupTender.Surcharge()

					Dim objSurchargeProduct As Product = Nothing
					Dim blnRemindGiftCard As Boolean
					Dim objPayments As Dictionary(Of Long, Decimal)
					Dim objLoyaltyAppVoucher As LoyaltyAppVoucher = Nothing
					Dim blnAmountShown As Boolean
					' Only an exact zero takes this confirm-only branch; negative totals (refunds)
					' and positive totals both use the tender popup in the Else.
					If decSaleTotal = 0 Then
						Using frm As New frmPopupCompleteSale
							' Tender state is raised before the dialog opens and lowered again on
							' both the complete path and the cancel path.
							PosSync.SetTenderState(True)
							If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
								objPayments = New Dictionary(Of Long, Decimal)
								Log.LogInfo("Zero-dollar tender successful. SaleID=" & m_smSaleManager.Sale.fldSaleID)
								Using objConnection As New SqlConnection(g_strConnectionString)
									objConnection.Open()
									' Each payment type gets a zero amount. The keys come from a
									' dictionary, so Add never meets a duplicate.
									For Each kvp In DbPcsPayment.GetPaymentsDictionary(True, objConnection, Nothing)
										objPayments.Add(kvp.Key, 0)
									Next
									objConnection.Close()
								End Using
								' For price-break rows, the break price becomes the unit price and
								' the ex-tax price is derived from it. Example: a taxable row with
								' a break price of 4.40 per kg, weighing 2.5 kg, at TaxRate 0.1
								' gives 11.00 inc tax and a PricePerItem of 10.00.
								For Each dr In (From i As dtSaleLinesRow In m_smSaleManager.DsSale.dtSaleLines
												Where i.RowState <> DataRowState.Deleted)
									If dr.IsPriceBreak AndAlso Not dr.IsPriceBreakPricePerUnitIncTaxNull Then
										dr.PricePerUnitIncTax = dr.PriceBreakPricePerUnitIncTax
										dr.TaxPerItem = dr.PriceBreakTaxPerItem
										Dim decPriceIncTax As Decimal
										If dr.WeightBased Then
											decPriceIncTax = dr.PricePerUnitIncTax * dr.Weight
										Else
											decPriceIncTax = dr.PricePerUnitIncTax
										End If
										If dr.Taxable Then
											dr.PricePerItem = decPriceIncTax / (1 + Config.TaxRate)
										Else
											dr.PricePerItem = decPriceIncTax
										End If
									End If
								Next

								blnRemindGiftCard = False
								For Each dr In (From i As dtSaleLinesRow In m_smSaleManager.DsSale.dtSaleLines
												Where i.RowState <> DataRowState.Deleted)
									' The card is found by stored ID, then by code, with the found
									' ID written back to the row. Only if both fail is a card
									' created with the row total, and gcValue drops to 0 so that
									' value isn't added a second time.
									If Not dr.IsMetaGiftCardCodeNull Then
										Dim gc As GiftCard = Nothing
										Dim gcValue = dr.GrandTotal
										Dim dtExpiry As Date?
										If Not dr.IsMetaGiftCardIDNull Then
											gc = GiftCard.LoadGiftCardID(dr.MetaGiftCardID)
										End If
										If gc Is Nothing Then
											gc = GiftCard.LoadCode(dr.MetaGiftCardCode)
											If gc IsNot Nothing Then
												dr.MetaGiftCardID = gc.GiftCardID
											End If
										End If
										If gc Is Nothing Then
											If Config.GiftCardSetExpiryOnActivate Then
												dtExpiry = Date.Now.Date + Config.GiftCardExpiryOffset
											End If
											gc = GiftCard.CreateGiftCard(dr.MetaGiftCardCode, gcValue, dtExpiry)
											dr.MetaGiftCardID = gc.GiftCardID
											gcValue = 0
										End If
										' For GIFTCARD rows on an already active card, only the
										' shortfall is added. A 50.00 row on a card holding 20.00
										' adds 30.00; a card holding 60.00 gives -10.00, and
										' nothing is added.
										If dr.ProductCode = "GIFTCARD" AndAlso gc.Active Then
											gcValue -= gc.CurrentValue
										End If
										' Inactive cards are activated: variable cards with the
										' computed value, fixed cards with no amount. Expiry is
										' set to today plus the configured offset when that option
										' is on.
										If Not gc.Active Then
											If gc.IsVariable Then
												gc.Activate(gcValue)
											Else
												gc.Activate()
											End If
											If Config.GiftCardSetExpiryOnActivate Then
												dtExpiry = Date.Now.Date + Config.GiftCardExpiryOffset
												gc.SetExpiry(dtExpiry)
											End If
										Else
											' On a recharge the expiry is only ever moved later.
											' An existing expiry beyond today plus the offset is
											' kept.
											If gcValue > 0 Then
												gc.AddValueToCard(gcValue)
												If Config.GiftCardSetExpiryOnRecharge Then
													dtExpiry = Date.Now.Date + Config.GiftCardExpiryOffset
													If gc.Expiry Is Nothing OrElse gc.Expiry.Value < dtExpiry Then
														gc.SetExpiry(dtExpiry)
													End If
												End If
											End If
										End If
										' Any gift-card row, new or existing, triggers the
										' give-gift-card reminder after completion.
										blnRemindGiftCard = True
									End If
								Next

								' The sale time is the local clock's Now, unlike the in-tender
								' timestamp, which came from the server's UTC time.
								m_smSaleManager.Sale.fldSalesShiftID = g_lngShiftID
								m_smSaleManager.Sale.fldSaleDateTime = Now
								m_smSaleManager.SaveSale(True)

								If Config.EnableSMSLoadOrder AndAlso m_smSaleManager.Sale.SmsOrderID.HasValue Then
									CompleteSmsOrder(m_smSaleManager.Sale.SmsOrderID.Value, m_smSaleManager.Sale.fldSaleID)
								End If

								' The email and sale ID are captured before the manager's Sale is
								' set to Nothing. Every completion call after that works from
								' lngSaleID alone.
								strCustomerEmail = m_smSaleManager.CurrentSaleCustomer?.fldCustomerEmail

								lngSaleID = m_smSaleManager.Sale.fldSaleID

								m_smSaleManager.Sale = Nothing
								m_smSaleManager.EberUser = Nothing
								m_smSaleManager.CurrentLoyaltyCard = Nothing

								' Payment rows are saved before the sale is marked complete, and
								' stock is reduced only after completion and sync notification.
								BusinessLogic.SavePaymentInfo(lngSaleID, objPayments)

								Log.LogInfo("Completing sale. SaleID=" & lngSaleID)

								BusinessLogic.CompleteSale(lngSaleID)

								PosSync.OnSaleCompleted()

								BusinessLogic.MarkItemsAsSoldAndReduceStock(lngSaleID)

								' A zero-total sale reports zero for total, paid, cash-out and
								' change.
								ApplicationMessager.OnSaleComplete(lngSaleID, 0, 0, 0, 0)

								pbpButtons.ItemCount = Nothing
								pbpButtons.SubTotal = Nothing
								pbpButtons.Markdowns = Nothing
								pbpButtons.Discounts = Nothing
								pbpButtons.Total = Nothing
								' In this branch the gift-card reminder comes before the receipt;
								' the tender branch shows it after the receipt.
								If blnRemindGiftCard Then
									Using frmGC As New frmPopupGiveGiftCard
										frmGC.ShowDialog(g_objDisplayManager.PrimaryForm)
									End Using
								End If

								' In Basic mode, the email prompt appears only when email receipts
								' are enabled and the customer has an address; printing is a
								' separate setting. Otherwise the receipt popup is shown with "No
								' Change" and an amount of 0.
								If Config.ReceiptMethod = ReceiptMethodEnum.Basic Then
									If (Config.EmailReceiptEnable AndAlso
										Not String.IsNullOrEmpty(strCustomerEmail) AndAlso
										frmPopupAsk.Ask(g_objDisplayManager.PrimaryForm,
											  "E-mail receipt to customer?", "Yes", "No") _
										  = DialogResult.OK) Then
										BusinessLogic.EmailReceipt(lngSaleID, strCustomerEmail, False, Nothing, Nothing)
									End If

									If Config.PosPrintReceipt Then
										BusinessLogic.PrintReceipt(lngSaleID, Me, False, Nothing, Nothing)
									End If
								Else
									Using frmReceipt As New frmPopupReceipt
										frmReceipt.SaleID = lngSaleID
										frmReceipt.Title = "No Change"
										frmReceipt.Amount = 0
										frmReceipt.Email = If(Config.EmailReceiptEnable, strCustomerEmail, Nothing)
										frmReceipt.ShowDialog(g_objDisplayManager.PrimaryForm)
									End Using
								End If

								' The next sale starts with the default customer and an empty
								' postcode.
								m_smSaleManager.CurrentSaleCustomer = m_smSaleManager.DefaultSaleCustomer
								m_smSaleManager.Postcode = String.Empty

								PosSync.SetTenderState(False)

								SaleDisplayClearRows()
								ClearInputs()
								UpdateSafeDropStatus()
								m_smSaleManager.UpdateSaleTotal()

								pbpButtons(PosButtonAction.SaleDiscount).Highlight = False
								pbpButtons(PosButtonAction.SaleNotes).Highlight = False

								ApplicationMessager.OnSaleIdle()

								If Config.SaleCompleteForceHotCashier Then
									ActionHotCashier()
								End If
							Else
								' On cancel the in-tender marker and timestamp are cleared, then
								' totals are recomputed and the sale saved with the same sequence
								' used at the start.
								m_smSaleManager.Sale.fldSaleInTender = Nothing
								m_smSaleManager.Sale.SaleInTenderTimestampUtc = Nothing

								m_smSaleManager.UpdatePriceBreaks()
								m_smSaleManager.UpdateSaleRowTotals()
								m_smSaleManager.UpdateSaleTotal()
								m_smSaleManager.SaveSale(True)
								PosSync.SetTenderState(False)

								' The cancel notification can still read the sale ID because Sale
								' was not detached on this path.
								ApplicationMessager.OnSalePaymentCancelled(m_smSaleManager.Sale.fldSaleID)
							End If
						End Using
						' Leaves through the Finally so scanner input is restored.
						Exit Sub
					Else
						PosSync.SetTenderState(True)

						Using objConnection As New SqlConnection(g_strConnectionString)
							objConnection.Open()
							DbPcsPayment.GetPaymentsDictionary(True, objConnection, Nothing)
							objConnection.Close()
						End Using

						' The loyalty-app reminder appears only when it is enabled and the user,
						' password and PIN are all non-empty.
						If Config.RemindLoyaltyApp AndAlso
						   Not String.IsNullOrEmpty(Config.LoyaltyAppUser) AndAlso
						   Not String.IsNullOrEmpty(Config.LoyaltyAppPass) AndAlso
						   Not String.IsNullOrEmpty(Config.LoyaltyAppPin) Then
							Using frm As New frmPopupRemindLoyaltyApp()
								frm.ShowDialog(g_objDisplayManager.PrimaryForm)
							End Using
						End If

						Log.LogInfo("Showing tender screen")

						Using frm As New frmPopupTender(decSaleTotal, m_smSaleManager.Sale.fldSaleID)
							' True only when both default and current customers exist and their
							' IDs differ; if either is Nothing the result is False.
							frm.IsCustomerSelected = (m_smSaleManager.DefaultSaleCustomer IsNot Nothing AndAlso
													  m_smSaleManager.CurrentSaleCustomer IsNot Nothing AndAlso
													  m_smSaleManager.DefaultSaleCustomer.fldCustomerID <> m_smSaleManager.CurrentSaleCustomer.fldCustomerID)
							If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
								Log.LogInfo("Tender successful. SaleID=" & m_smSaleManager.Sale.fldSaleID)

								objPayments = frm.GetPaymentList()
								arySurcharges = frm.GetSurcharges()

								' Surcharges become sale rows only when a surcharge PLU is
								' configured and found in the product cache; otherwise none are
								' added. Each surcharge adds one row, then totals are recomputed.
								If arySurcharges IsNot Nothing AndAlso arySurcharges.Length > 0 AndAlso
									Not String.IsNullOrEmpty(Config.SurchargeProductPLU) AndAlso
									Cache.ProductsByCode.ContainsKey(Config.SurchargeProductPLU) Then
									objSurchargeProduct = Cache.ProductsByCode(Config.SurchargeProductPLU)
									For Each i In arySurcharges
										m_smSaleManager.AddSurchargeRow(objSurchargeProduct, Nothing, i.Description, i.Amount)
									Next
									m_smSaleManager.UpdateSaleRowTotals()
									m_smSaleManager.UpdateSaleTotal()
								End If

								' Same price-break lock-in as the zero branch, but it also stores
								' the original price and tax. At 11.00 inc tax and a rate of 0.1
								' that gives 10.00 and 1.00.
								For Each dr In (From i As dtSaleLinesRow In m_smSaleManager.DsSale.dtSaleLines
												Where i.RowState <> DataRowState.Deleted)
									If dr.IsPriceBreak AndAlso Not dr.IsPriceBreakPricePerUnitIncTaxNull Then
										dr.PricePerUnitIncTax = dr.PriceBreakPricePerUnitIncTax
										dr.TaxPerItem = dr.PriceBreakTaxPerItem
										Dim decPriceIncTax As Decimal
										If dr.WeightBased Then
											decPriceIncTax = dr.PricePerUnitIncTax * dr.Weight
										Else
											decPriceIncTax = dr.PricePerUnitIncTax
										End If
										If dr.Taxable Then
											dr.PricePerItem = decPriceIncTax / (1 + Config.TaxRate)
										Else
											dr.PricePerItem = decPriceIncTax
										End If
										dr.OrigPricePerItem = dr.PricePerItem
										dr.OrigTaxPerItem = decPriceIncTax - dr.PricePerItem
									End If
								Next

								' The flag starts from the popup's own answer, and any gift-card
								' row below forces it to True.
								blnRemindGiftCard = frm.ShouldRemindGiftCard

								For Each dr In (From i As dtSaleLinesRow In m_smSaleManager.DsSale.dtSaleLines
												Where i.RowState <> DataRowState.Deleted)
									If Not dr.IsMetaGiftCardCodeNull Then
										Dim gc As GiftCard = Nothing
										Dim gcValue = dr.GrandTotal
										Dim dtExpiry As Date?
										If Not dr.IsMetaGiftCardIDNull Then
											gc = GiftCard.LoadGiftCardID(dr.MetaGiftCardID)
										End If
										If gc Is Nothing Then
											gc = GiftCard.LoadCode(dr.MetaGiftCardCode)
											If gc IsNot Nothing Then
												dr.MetaGiftCardID = gc.GiftCardID
											End If
										End If
										If gc Is Nothing Then
											If Config.GiftCardSetExpiryOnActivate Then
												dtExpiry = Date.Now.Date + Config.GiftCardExpiryOffset
											End If
											gc = GiftCard.CreateGiftCard(dr.MetaGiftCardCode, gcValue, dtExpiry)
											dr.MetaGiftCardID = gc.GiftCardID
											gcValue = 0
										End If
										If dr.ProductCode = "GIFTCARD" AndAlso gc.Active Then
											gcValue -= gc.CurrentValue
										End If
										If Not gc.Active Then
											If gc.IsVariable Then
												gc.Activate(gcValue)
											Else
												gc.Activate()
											End If
											If Config.GiftCardSetExpiryOnActivate Then
												dtExpiry = Date.Now.Date + Config.GiftCardExpiryOffset
												gc.SetExpiry(dtExpiry)
											End If
										Else
											If gcValue > 0 Then
												gc.AddValueToCard(gcValue)
												If Config.GiftCardSetExpiryOnRecharge Then
													dtExpiry = Date.Now.Date + Config.GiftCardExpiryOffset
													If gc.Expiry Is Nothing OrElse gc.Expiry.Value < dtExpiry Then
														gc.SetExpiry(dtExpiry)
													End If
												End If
											End If

										End If
										blnRemindGiftCard = True
									End If
								Next

								m_smSaleManager.Sale.fldSalesShiftID = g_lngShiftID
								m_smSaleManager.Sale.fldSaleDateTime = Now
								m_smSaleManager.SaveSale(False)

								' Completion is announced with the popup's figures while the sale
								' is still attached, so its ID can be read.
								ApplicationMessager.OnSaleComplete(m_smSaleManager.Sale.fldSaleID, frm.Total, frm.Paid, frm.CashOut, frm.Change)

								' The earn value is the total of non-gift-card rows, capped by the
								' popup's TotalNonLoyalty. For example, rows of 40.00 plus a 50.00
								' gift card, with TotalNonLoyalty at 30.00, give 30.00.
								Dim earnValueTotal As Decimal = 0
								For Each dr In (From i As dtSaleLinesRow In m_smSaleManager.DsSale.dtSaleLines
												Where i.RowState <> DataRowState.Deleted)
									If dr.ProductCode <> "GIFTCARD" AndAlso dr.ProductCode <> "ADDGIFTCARD" Then
										earnValueTotal += dr.GrandTotal
									End If
								Next
								earnValueTotal = Math.Min(earnValueTotal, frm.TotalNonLoyalty)
								' Only one scheme awards points, checked in this order: attached
								' loyalty card, then the loyalty app, then Eber when an API key is
								' set.
								If earnValueTotal > 0 Then
									If m_smSaleManager.CurrentLoyaltyCard IsNot Nothing Then
										' Points are rounded up: 30.20 at an earn rate of 0.5
										' gives 15.1, which becomes 16 points.
										Dim earnPoints = CLng(Math.Ceiling(earnValueTotal * Config.LoyaltyEarnRate))
										Using con As New SqlConnection(g_strConnectionString)
											con.Open()
											' The refresh, balance change and log entry share one
											' transaction. Any error rolls all of them back and is
											' logged, and completion continues without points.
											Using tr As SqlTransaction = con.BeginTransaction
												Try
													m_smSaleManager.CurrentLoyaltyCard.RefreshForUpdate(con, tr)
													m_smSaleManager.CurrentLoyaltyCard.AddBalance(earnPoints, con, tr)

													Dim cardlog = New PosLoyaltyCardLog(m_smSaleManager.CurrentLoyaltyCard.CardID,
																		m_smSaleManager.Sale.fldSaleID,
																		earnValueTotal,
																		earnPoints,
																		Nothing,
																		Nothing)
													cardlog.Save(con, tr)

													tr.Commit()
												Catch ex As Exception
													Log.LogError("Error awarding loyalty card points. SaleID=" & m_smSaleManager.Sale.fldSaleID, ex)
													tr.Rollback()
												End Try
											End Using
											con.Close()
										End Using
									ElseIf LoyaltyAppManager.LoyaltyappEnabled Then
										' In forced mode the earn is done directly and a voucher
										' is built. A failure is logged and leaves the voucher as
										' Nothing, so no voucher is printed.
										If Config.ForceLoyaltyApp Then
											Try
												Dim lat = LoyaltyAppManager.Earn(earnValueTotal)
												Using con As New SqlConnection(g_strConnectionString)
													con.Open()
													objLoyaltyAppVoucher = New LoyaltyAppVoucher(con, "VoucherEarnEmbedded.xml", lat)
													objLoyaltyAppVoucher.Transaction = lat
													con.Close()
												End Using
											Catch ex As Exception
												Log.LogError("Error creating Loyaltyapp voucher.", ex)
											End Try
										Else
											Using frm3 As New frmPopupAskPerformLoyaltyApp
												' Setting this stops the separate change/refund
												' popup later on. It is set even when the ask dialog
												' shows no amount.
												blnAmountShown = True
												If frm.Change > 0 Then
													frm3.Title = "Change"
													frm3.Amount = frm.Change
													frm3.ShowAmount = True
												ElseIf frm.CashIn < 0 Then
													frm3.Title = "Cash Refund"
													frm3.Amount = frm.CashIn
													frm3.ShowAmount = True
												End If
												If frm3.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
													Using frm2 As New frmPopupLoyaltyAppEarn
														frm2.Amount = earnValueTotal
														If frm2.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
															objLoyaltyAppVoucher = frm2.Voucher
														End If
													End Using
												End If
											End Using
										End If
									ElseIf Not String.IsNullOrEmpty(Config.EberApiKey) Then
										' In forced Eber mode the earn dialog opens without asking
										' first, and exceptions from it are only logged.
										If Config.ForceEber Then
											Try
												Using frm2 As New frmPopupEberEarn
													frm2.Sale = Sale.Load(m_smSaleManager.Sale.fldSaleID)
													frm2.UserInfo = m_smSaleManager.EberUser
													If m_smSaleManager.CurrentSaleCustomer IsNot Nothing Then
														' Email and phone are prefilled only when the
														' current customer is not the default one;
														' Object.Equals also copes with either ID being
														' Nothing.
														If Not Object.Equals(m_smSaleManager.CurrentSaleCustomer?.fldCustomerID, m_smSaleManager.DefaultSaleCustomer?.fldCustomerID) Then
															frm2.UserEmail = m_smSaleManager.CurrentSaleCustomer.fldCustomerEmail
															frm2.UserPhone = m_smSaleManager.CurrentSaleCustomer.fldCustomerTel
														End If
													End If
													frm2.ShowDialog(g_objDisplayManager.PrimaryForm)
												End Using
											Catch ex As Exception
												Log.LogError("Error issuing Eber points.", ex)
											End Try
										Else
											Using frm3 As New frmPopupAskPerformEber
												blnAmountShown = True
												If frm.Change > 0 Then
													frm3.Title = "Change"
													frm3.Amount = frm.Change
													frm3.ShowAmount = True
												ElseIf frm.CashIn < 0 Then
													frm3.Title = "Cash Refund"
													frm3.Amount = frm.CashIn
													frm3.ShowAmount = True
												End If
												If frm3.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
													Using frm2 As New frmPopupEberEarn
														frm2.Sale = Sale.Load(m_smSaleManager.Sale.fldSaleID)
														frm2.UserInfo = m_smSaleManager.EberUser
														If m_smSaleManager.CurrentSaleCustomer IsNot Nothing Then
															If Not Object.Equals(m_smSaleManager.CurrentSaleCustomer?.fldCustomerID, m_smSaleManager.DefaultSaleCustomer?.fldCustomerID) Then
																frm2.UserEmail = m_smSaleManager.CurrentSaleCustomer.fldCustomerEmail
																frm2.UserPhone = m_smSaleManager.CurrentSaleCustomer.fldCustomerTel
															End If
														End If
														Try
															frm2.ShowDialog(g_objDisplayManager.PrimaryForm)
														Catch ex As Exception
															Log.LogError("Error issuing Eber points.", ex)
														End Try
													End Using
												End If
											End Using
										End If

									End If
								End If

								If Config.EnableSMSLoadOrder AndAlso m_smSaleManager.Sale.SmsOrderID.HasValue Then
									CompleteSmsOrder(m_smSaleManager.Sale.SmsOrderID.Value, m_smSaleManager.Sale.fldSaleID)
								End If

								' As in the zero branch, the email and ID are captured before the
								' sale is detached from the manager.
								strCustomerEmail = m_smSaleManager.CurrentSaleCustomer?.fldCustomerEmail

								lngSaleID = m_smSaleManager.Sale.fldSaleID

								m_smSaleManager.Sale = Nothing
								m_smSaleManager.EberUser = Nothing
								m_smSaleManager.CurrentLoyaltyCard = Nothing

								' Same completion order as the zero branch: payments, completion,
								' sync, then stock.
								BusinessLogic.SavePaymentInfo(lngSaleID, objPayments)

								Log.LogInfo("Completing sale. SaleID=" & lngSaleID)

								BusinessLogic.CompleteSale(lngSaleID)

								PosSync.OnSaleCompleted()

								BusinessLogic.MarkItemsAsSoldAndReduceStock(lngSaleID)

								pbpButtons.ItemCount = Nothing
								pbpButtons.SubTotal = Nothing
								pbpButtons.Markdowns = Nothing
								pbpButtons.Discounts = Nothing
								pbpButtons.Total = Nothing

								' Receipt and email failures are logged here, so the screen reset
								' below still runs.
								Try
									If Config.ReceiptMethod = ReceiptMethodEnum.Basic Then
										If (Config.EmailReceiptEnable AndAlso
											Not String.IsNullOrEmpty(strCustomerEmail) AndAlso
											frmPopupAsk.Ask(g_objDisplayManager.PrimaryForm,
												  "E-mail receipt to customer?", "Yes", "No") _
											  = DialogResult.OK) Then
											BusinessLogic.EmailReceipt(lngSaleID, strCustomerEmail, False, Nothing, Nothing)
										End If

										If Config.PosPrintReceipt Then
											' The voucher layout is swapped to the embedded
											' template before it is printed with the receipt,
											' along with any remaining gift-card balance.
											If objLoyaltyAppVoucher IsNot Nothing Then
												objLoyaltyAppVoucher.ReplaceLayout("VoucherEarnEmbedded.xml")
											End If
											BusinessLogic.PrintReceipt(lngSaleID, Me, False, objLoyaltyAppVoucher, frm.GiftCardAmountRemaining)
										End If
										' A negative CashIn is a refund and is shown as it is, so
										' -5.00 appears under "Cash Refund" as -5.00. Change takes
										' priority when it is positive.
										If Not blnAmountShown Then
											If frm.Change > 0 Then
												Using frm4 As New frmPopupCashDisplay("Change", frm.Change)
													frm4.ShowDialog(g_objDisplayManager.PrimaryForm)
												End Using
											ElseIf frm.CashIn < 0 Then
												Using frm4 As New frmPopupCashDisplay("Cash Refund", frm.CashIn)
													frm4.ShowDialog(g_objDisplayManager.PrimaryForm)
												End Using
											End If
										End If
									Else
										' The popup title follows the same rule: change when
										' positive, otherwise a refund when CashIn is negative,
										' otherwise "No Change" with an amount of 0.
										Using frmReceipt As New frmPopupReceipt
											frmReceipt.SaleID = lngSaleID
											frmReceipt.LoyaltyVoucher = objLoyaltyAppVoucher
											frmReceipt.GiftCardAmountRemaining = frm.GiftCardAmountRemaining
											If frm.Change > 0 Then
												frmReceipt.Title = "Change"
												frmReceipt.Amount = frm.Change
											ElseIf frm.CashIn < 0 Then
												frmReceipt.Title = "Cash Refund"
												frmReceipt.Amount = frm.CashIn
											Else
												frmReceipt.Title = "No Change"
												frmReceipt.Amount = 0
											End If
											frmReceipt.Email = If(Config.EmailReceiptEnable, strCustomerEmail, Nothing)
											frmReceipt.ShowDialog(g_objDisplayManager.PrimaryForm)
										End Using
									End If
								Catch ex As Exception
									Log.LogError("Error printing receipt", ex)
								End Try

								' The gift-card reminder appears only after the receipt step has
								' finished or failed.
								If blnRemindGiftCard Then
									Using frmGC As New frmPopupGiveGiftCard
										frmGC.ShowDialog(g_objDisplayManager.PrimaryForm)
									End Using
								End If

								m_smSaleManager.CurrentSaleCustomer = m_smSaleManager.DefaultSaleCustomer
								m_smSaleManager.Postcode = String.Empty

								PosSync.SetTenderState(False)

								SaleDisplayClearRows()
								ClearInputs()
								UpdateSafeDropStatus()
								m_smSaleManager.UpdateSaleTotal()
								UpdateFormState()

								ApplicationMessager.OnSaleIdle()

								pbpButtons(PosButtonAction.SaleDiscount).Highlight = False
								pbpButtons(PosButtonAction.SaleNotes).Highlight = False

								If Config.SaleCompleteForceHotCashier Then
									ActionHotCashier()
								End If
							Else
								' On cancel, the marker is cleared and the sale is resaved exactly
								' as in the zero branch's cancel path.
								m_smSaleManager.Sale.fldSaleInTender = Nothing
								m_smSaleManager.Sale.SaleInTenderTimestampUtc = Nothing

								m_smSaleManager.UpdatePriceBreaks()
								m_smSaleManager.UpdateSaleRowTotals()
								m_smSaleManager.UpdateSaleTotal()
								m_smSaleManager.SaveSale(True)
								PosSync.SetTenderState(False)

								ApplicationMessager.OnSalePaymentCancelled(m_smSaleManager.Sale.fldSaleID)
							End If
						End Using
						Exit Sub
					End If
				Catch ex As Exception
					tp.Exception(ex)
					Throw
				Finally
					UsesScanner = True
				End Try

			End Using

		End Using

	End Sub


End Class
