''' <summary>
''' Records sales and sub-operations (stock removals) against transaction rows in a SQL Server
''' database, keeping product stock totals, carton/packet links and pallet totals in step.
''' SellItemsAndReduceStock and SubOp are the two entry points. For each request they look up the
''' product in Cache, then choose a path by whether the product is traceable and whether the request
''' carries a serial number. Where location matters, they try the register location before the
''' product's default location. Every SQL command and save receives the same connection and optional
''' transaction, so a whole request list can commit or roll back together. Packet/carton handling
''' runs only when a CartonDetails table exists, and pallet totals are recalculated after rows are
''' sold; in the sale paths this happens only when configured.
''' </summary>
Public Class TransactionLogic

#Region "Constants"
    ''' <summary>
    ''' Combined with AND into the packet flag that the non-traceable sale paths pass on; while it
    ''' is False, those paths never run carton/packet logic, even when the CartonDetails table
    ''' exists.
    ''' </summary>
    Private Const ENABLE_PACKET_LOGIC_FOR_NON_TRACEABLE As Boolean = False
#End Region

#Region "Sale"
    ''' <summary>
    ''' Handles each request on its own. Traceable products with a serial sell the exact matching
    ''' transaction. Traceable products without a serial sell one row found by weight or age, first
    ''' at the register location and then, if quantity remains, at the default location.
    ''' Non-traceable products draw quantity from the register location, then take the remainder
    ''' from the default location. Requests whose product code is not in the cache are skipped
    ''' entirely, including the stock reduction.
    ''' </summary>
    Public Shared Sub SellItemsAndReduceStock(lstRequests As List(Of SaleRequest), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
        Dim prodProduct As Product
        ' Queried once for the whole list; the answer depends only on the database schema.
        Dim blnIsPacketLogicActive As Boolean = IsPacketLogicActive(scConnection, stTransaction)
        Dim intQtyToSell As Integer
        Dim intQtySold As Integer
        Dim intTotalQtySold As Integer

        For Each srRequest As SaleRequest In lstRequests
            prodProduct = Cache.GetProductByCode(srRequest.ProductCode)
            If prodProduct IsNot Nothing Then
                ' Counts down as rows are sold, so the default-location attempt runs only when the
                ' register location did not cover the request.
                intQtyToSell = srRequest.Count
                If prodProduct.Traceble Then
                    If srRequest.SerialNo IsNot Nothing Then
                        ' Returns 1 if a matching transaction was found and sold, else 0;
                        ' serialised requests have no location fallback.
                        intQtySold = SellTraceableProductWithSerial(srRequest, blnIsPacketLogicActive, scConnection, stTransaction)
                        intQtyToSell -= intQtySold
                        intTotalQtySold += intQtySold
                    Else
                        ' The traceable helper sells at most one row per call. A request with
                        ' Count 3 sells one row here, drops to 2, and sells at most one more at
                        ' the default location, so this path marks at most two rows sold per
                        ' request.
                        If intQtyToSell > 0 AndAlso Settings.RegisterLocationID IsNot Nothing Then
                            intQtySold = SellTraceableProductFromLocationWithoutSerial(srRequest.ProductCode, srRequest.Weight, srRequest.Customer, Settings.RegisterLocationID.Value, blnIsPacketLogicActive, scConnection, stTransaction)
                            intQtyToSell -= intQtySold
                            intTotalQtySold += intQtySold
                        End If
                        If intQtyToSell > 0 Then
                            If prodProduct.DefaultLocationID IsNot Nothing Then
                                intQtySold = SellTraceableProductFromLocationWithoutSerial(srRequest.ProductCode, srRequest.Weight, srRequest.Customer, prodProduct.DefaultLocationID.Value, blnIsPacketLogicActive, scConnection, stTransaction)
                                intQtyToSell -= intQtySold
                                intTotalQtySold += intQtySold
                            End If
                        End If
                    End If
                    ' Product stock is reduced by the requested Count and weight (0 when no weight
                    ' is given), independent of how many transaction rows were marked sold above.
                    DbPcsProduct.RemoveItemFromStockByProductCode(prodProduct.ProductCode, srRequest.Count, srRequest.Weight.GetValueOrDefault, scConnection, stTransaction)
                Else
                    If intQtyToSell > 0 AndAlso Settings.RegisterLocationID IsNot Nothing Then
                        ' Unlike the traceable path, the remaining quantity is passed in, so one
                        ' call can cover several units across many rows.
                        intQtySold = SellNonTraceableProductFromLocation(srRequest.ProductCode, intQtyToSell, srRequest.Customer, Settings.RegisterLocationID.Value, blnIsPacketLogicActive AndAlso ENABLE_PACKET_LOGIC_FOR_NON_TRACEABLE, scConnection, stTransaction)
                        intQtyToSell -= intQtySold
                        intTotalQtySold += intQtySold
                    End If
                    If intQtyToSell > 0 Then
                        If prodProduct.DefaultLocationID IsNot Nothing Then
                            intQtySold = SellNonTraceableProductFromLocation(srRequest.ProductCode, intQtyToSell, srRequest.Customer, prodProduct.DefaultLocationID.Value, blnIsPacketLogicActive AndAlso ENABLE_PACKET_LOGIC_FOR_NON_TRACEABLE, scConnection, stTransaction)
                            intQtyToSell -= intQtySold
                            intTotalQtySold += intQtySold
                        End If
                    End If
                    DbPcsProduct.RemoveItemFromStockByProductCode(prodProduct.ProductCode, srRequest.Count, srRequest.Weight.GetValueOrDefault, scConnection, stTransaction)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sells the transaction identified by the request's barcode, serial and dates, wherever it is
    ''' stored; the result is the number of rows sold (0 or 1).
    ''' </summary>
    Private Shared Function SellTraceableProductWithSerial(srRequest As SaleRequest, blnIsPacketLogicActive As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Integer
        Dim tTransaction As DbPcsTransaction
        tTransaction = FindExactTransaction(srRequest, scConnection, stTransaction)
        If tTransaction IsNot Nothing Then
            SellTransaction(tTransaction, srRequest.Customer, blnIsPacketLogicActive, scConnection, stTransaction)
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Picks a single unsold row of the product at the location and sells it, returning 1, or
    ''' returns 0 when nothing qualifies. An exact net-weight match is tried first, then an
    ''' age-based choice.
    ''' </summary>
    Private Shared Function SellTraceableProductFromLocationWithoutSerial(strProductCode As String, decNetWeight As Decimal?, strCustomer As String, lngLocationID As Long, blnIsPacketLogicActive As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Integer
        Dim tTransaction As DbPcsTransaction

        If decNetWeight IsNot Nothing Then
            ' With a weight given, e.g. 2.350, a row at this location with exactly that net weight
            ' wins over the age-based choice below; if none exists, the code falls through.
            tTransaction = DbPcsTransaction.GetUnsoldByLocationIDProductCodeNetWeight(lngLocationID, strProductCode, decNetWeight.Value, scConnection, stTransaction)
            If tTransaction IsNot Nothing Then
                SellTransaction(tTransaction, strCustomer, blnIsPacketLogicActive, scConnection, stTransaction)
                Return 1
            End If
        End If

        ' With packet logic, three lookups are tried in turn and the first row found is sold: not
        ' a packet and not in a carton, then not in a carton, then a packet.
        If blnIsPacketLogicActive Then
            tTransaction = DbPcsTransaction.GetOldestUnsoldTransactionInLocationNotPacketNotInCarton(strProductCode, lngLocationID, scConnection, stTransaction)
            If tTransaction Is Nothing Then
                tTransaction = DbPcsTransaction.GetOldestUnsoldTransactionInLocationNotInCarton(strProductCode, lngLocationID, scConnection, stTransaction)
            End If
            If tTransaction Is Nothing Then
                tTransaction = DbPcsTransaction.GetOldestUnsoldTransactionInLocationIsPacket(strProductCode, lngLocationID, scConnection, stTransaction)
            End If
            If tTransaction IsNot Nothing Then
                SellTransaction(tTransaction, strCustomer, blnIsPacketLogicActive, scConnection, stTransaction)
                Return 1
            Else
                Return 0
            End If
        Else
            ' Without packet logic, the oldest unsold row at the location is taken with no carton
            ' or packet distinction.
            tTransaction = DbPcsTransaction.GetOldestUnsoldTransactionInLocation(strProductCode, lngLocationID, scConnection, stTransaction)
            If tTransaction IsNot Nothing Then
                SellTransaction(tTransaction, strCustomer, blnIsPacketLogicActive, scConnection, stTransaction)
                Return 1
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Two modes, chosen by Config.NonTraceablePerTransaction. Per-transaction mode treats each
    ''' returned row as one unit and marks it sold outright. Otherwise rows carry a stock quantity
    ''' that is drawn down in part, and the rows stay unsold. The return value is the quantity
    ''' taken, which the caller subtracts from what is still to sell.
    ''' </summary>
    Private Shared Function SellNonTraceableProductFromLocation(strProductCode As String, intQtyToSell As Integer, strCustomer As String, lngLocationID As Long, blnIsPacketLogicActive As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Integer
        Dim lstTransactions As List(Of DbPcsTransaction)
        Dim lstNonTraceableCarton As New List(Of Long)
        Dim intAvailableQty As Integer
        Dim intSellQty As Integer
        Dim intQtySold As Integer

        lstTransactions = DbPcsTransaction.GetUnsoldByLocationIDProductCode(lngLocationID, strProductCode, intQtyToSell, scConnection, stTransaction)
        ' Each returned row counts as one unit, so the result is the number of rows rather than
        ' intQtyToSell.
        If Config.NonTraceablePerTransaction Then
            For Each tTransaction In lstTransactions
                SellTransaction(tTransaction, strCustomer, blnIsPacketLogicActive, scConnection, stTransaction)
            Next
            Return lstTransactions.Count
        Else
            ' Example: with 6 needed and rows holding 4 and 10, the first row goes to StockQty 0
            ' (consumed +4), the second to StockQty 8 (consumed +2), and 6 is returned. Rows on
            ' this path are not flagged sold; only their stock counters change.
            For Each tTransaction In lstTransactions
                If intQtyToSell <= 0 Then
                    Exit For
                End If

                ' StockQty is nullable; a row never drawn from falls back to its piece count as
                ' its available quantity.
                intAvailableQty = Convert.ToInt32(If(tTransaction.StockQty, tTransaction.fldTransactionPieces))
                intSellQty = Math.Min(intQtyToSell, intAvailableQty)
                tTransaction.StockQty = intAvailableQty - intSellQty
                ' StockConsumed accumulates across sales, starting from 0 when unset.
                tTransaction.StockConsumed = tTransaction.StockConsumed.GetValueOrDefault + intSellQty
                tTransaction.Save(scConnection, stTransaction)
                ' Every touched row is collected so pallet totals can be recalculated once, in a
                ' single set-based update after the loop.
                lstNonTraceableCarton.Add(tTransaction.fldTransactionID)

                intQtyToSell -= intSellQty
                intQtySold += intSellQty

                ' Always False when called from SellItemsAndReduceStock, because of the constant
                ' above.
                If blnIsPacketLogicActive Then
                    lstNonTraceableCarton.AddRange(DoCartonPacketLogic(tTransaction.fldTransactionID, strCustomer, scConnection, stTransaction))
                End If
            Next

            If Config.TransactionUpdatePalletQuantities Then
                If lstNonTraceableCarton.Count > 0 Then
                    UpdatePalletForTransactionIDList(lstNonTraceableCarton, scConnection, stTransaction)
                End If
            End If

            ' The sum of partial draws, which can be less than requested when the rows run out.
            Return intQtySold
        End If
    End Function

    ''' <summary>
    ''' Marks one row sold to the customer and saves it. It then optionally passes the sale on to
    ''' the row's carton or packets, and refreshes the totals of every pallet holding a changed row.
    ''' </summary>
    Private Shared Sub SellTransaction(tTransaction As DbPcsTransaction, strCustomer As String, blnIsPacketLogicActive As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Dim lstNonTraceableTransactionIDs As New List(Of Long)

        tTransaction.fldTransactionSold = True
        tTransaction.fldTransactionCustomer = strCustomer
        tTransaction.fldTransactionStateID = g_intTransactionStateIDSold
        tTransaction.Save(scConnection, stTransaction)
        ' The row itself is included so its own pallet is refreshed along with any carton or
        ' packets changed below.
        lstNonTraceableTransactionIDs.Add(tTransaction.fldTransactionID)

        If blnIsPacketLogicActive Then
            lstNonTraceableTransactionIDs.AddRange(DoCartonPacketLogic(tTransaction.fldTransactionID, strCustomer, scConnection, stTransaction))
        End If

        If Config.TransactionUpdatePalletQuantities Then
            If lstNonTraceableTransactionIDs.Count > 0 Then
                UpdatePalletForTransactionIDList(lstNonTraceableTransactionIDs, scConnection, stTransaction)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works in two directions. If the sold row is a carton and the config allows, its still-unsold
    ''' packets are sold with it. Otherwise, if the row is a packet inside a carton, the carton is
    ''' marked sold once every other packet in it is sold or sub-operated. Returns the IDs of the
    ''' extra rows changed, for pallet recalculation; the list is empty when nothing applies.
    ''' </summary>
    Private Shared Function DoCartonPacketLogic(lngTransactionID As Long, strCustomer As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As List(Of Long)
        Dim tCarton As DbPcsTransaction = Nothing
        Dim lstPackets As List(Of DbPcsTransaction)
        Dim lstPacketsToUpdate As New List(Of DbPcsTransaction)
        Dim lstNonTraceableCarton As New List(Of Long)

        ' When this option is off, tCarton stays Nothing and the packet-to-carton branch runs
        ' instead.
        If Config.TransactionSellPacketsWhenCartonSold Then
            tCarton = DbPcsTransaction.GetCartonByID(lngTransactionID, scConnection, stTransaction)
        End If

        If tCarton IsNot Nothing Then
            lstPackets = DbPcsTransaction.GetPacketsFromCartonID(tCarton.fldTransactionID, scConnection, stTransaction)
            For Each tPacket In lstPackets
                ' The nullable result covers three cases: False for the sold row itself and for
                ' the carton's own row, Nothing when the packet's sold flag is null, and otherwise
                ' the negation of sold.
                Dim blnIsUnsold As Boolean? = If(tPacket.fldTransactionID <> lngTransactionID AndAlso tPacket.fldTransactionID <> tCarton.fldTransactionID, Not tPacket.fldTransactionSold, False)
                If blnIsUnsold Is Nothing OrElse blnIsUnsold Then
                    ' Rows with a null sold flag and packets already removed by a sub-operation
                    ' are left untouched; only packets with a definite unsold flag are sold.
                    If Not tPacket.fldTransactionSubOp.GetValueOrDefault AndAlso blnIsUnsold IsNot Nothing Then
                        tPacket.fldTransactionSold = True
                        tPacket.fldTransactionCustomer = strCustomer
                        tPacket.fldTransactionStateID = g_intTransactionStateIDSold
                        lstPacketsToUpdate.Add(tPacket)
                        lstNonTraceableCarton.Add(tPacket.fldTransactionID)
                    End If
                End If
            Next
        Else
            If Config.TransactionSellCartonWhenEmpty Then
                ' Looks up the carton that contains this packet; tCarton stays Nothing when the
                ' option is off.
                tCarton = DbPcsTransaction.GetCartonFromPacketID(lngTransactionID, scConnection, stTransaction)
            End If
            ' False when there is no carton or the lookup returned the same row. That ends this
            ' branch before tCarton is dereferenced; Nothing arises only when a carton exists.
            Dim blnIsUnsold As Boolean? = If(tCarton IsNot Nothing AndAlso tCarton.fldTransactionID <> lngTransactionID, Not tCarton.fldTransactionSold, False)
            If blnIsUnsold Is Nothing OrElse blnIsUnsold Then
                If Not tCarton.fldTransactionSubOp.GetValueOrDefault AndAlso blnIsUnsold IsNot Nothing Then
                    lstPackets = DbPcsTransaction.GetPacketsFromCartonID(tCarton.fldTransactionID, scConnection, stTransaction)
                    ' Removes the just-sold packet and the carton's own row, so the test below
                    ' covers only the carton's other packets.
                    lstPackets.RemoveAll(Function(p) p.fldTransactionID = lngTransactionID OrElse p.fldTransactionID = tCarton.fldTransactionID)
                    ' All returns True for an empty list, so a carton whose only packet was just
                    ' sold is marked sold too.
                    If lstPackets.All(Function(t) t.fldTransactionSold OrElse t.fldTransactionSubOp.GetValueOrDefault) Then
                        tCarton.fldTransactionSold = True
                        tCarton.fldTransactionCustomer = strCustomer
                        tCarton.fldTransactionStateID = g_intTransactionStateIDSold
                        lstPacketsToUpdate.Add(tCarton)
                        lstNonTraceableCarton.Add(tCarton.fldTransactionID)
                    End If
                End If
            End If
        End If

        ' More than three rows are saved through the list overload; one to three rows are saved
        ' one at a time.
        If lstPacketsToUpdate.Count > 3 Then
            DbPcsTransaction.Save(lstPacketsToUpdate, scConnection, stTransaction)
        ElseIf lstPacketsToUpdate.Count > 0 Then
            For Each tTransaction In lstPacketsToUpdate
                tTransaction.Save(scConnection, stTransaction)
            Next
        End If

        Return lstNonTraceableCarton
    End Function
#End Region

#Region "SubOp"
    ''' <summary>
    ''' Routes each sub-operation request. Traceable with a serial consumes that exact transaction.
    ''' Traceable without a serial only records a sub-operation and lowers product stock.
    ''' Non-traceable draws from the register location, then the default location. Requests for
    ''' products not in the cache are ignored. Non-traceable handling lowers sorRequest.Count, and
    ''' ProcessSubOpRequestWithSerialNo overwrites Count and Weight, so the caller's request objects
    ''' are changed by this call.
    ''' </summary>
    Public Shared Sub SubOp(lstRequests As List(Of SubOpRequest), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
        Dim prodProduct As Product

        For Each sorRequest As SubOpRequest In lstRequests
            prodProduct = Cache.GetProductByCode(sorRequest.ProductCode)
            If prodProduct IsNot Nothing Then
                If prodProduct.Traceble Then
                    If sorRequest.SerialNo IsNot Nothing Then
                        ProcessSubOpRequestWithSerialNo(prodProduct, sorRequest, scConnection, stTransaction)
                    Else
                        ' No transaction row is touched here: with SerialNo Nothing, InsertRecord
                        ' records the sub-operation and reduces product stock only.
                        ProcessBarcodeWithOutSerialNo(prodProduct, sorRequest, scConnection, stTransaction)
                    End If
                Else

                    ' NonTraceableSubOp lowers Count by what it consumed, so the default location
                    ' only gets the remainder.
                    If sorRequest.Count > 0 AndAlso Settings.RegisterLocationID IsNot Nothing Then
                        NonTraceableSubOp(prodProduct, Settings.RegisterLocationID.Value, sorRequest, scConnection, stTransaction)
                    End If
                    If sorRequest.Count > 0 Then
                        If prodProduct.DefaultLocationID IsNot Nothing Then
                            NonTraceableSubOp(prodProduct, prodProduct.DefaultLocationID.Value, sorRequest, scConnection, stTransaction)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    Private Shared Sub ProcessBarcodeWithOutSerialNo(pProduct As Product, sorRequest As SubOpRequest, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        ' Passes True so the quantity goes through the product's pieces rules.
        InsertRecord(pProduct, sorRequest.Count, sorRequest.Weight, sorRequest.SerialNo, sorRequest.SubOpType, sorRequest.OperatorCode, True, scConnection, stTransaction)
    End Sub

    ''' <summary>
    ''' Applies a sub-operation to one exact transaction. It overwrites the request's Count and
    ''' Weight with the row's own pieces and net weight, or with the packet/carton current values,
    ''' then records the sub-operation. Finally it marks the row sold, with a note pointing at the
    ''' new sub-operation ID.
    ''' </summary>
    Private Shared Sub ProcessSubOpRequestWithSerialNo(pProduct As Product, sorRequest As SubOpRequest, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Dim tTransaction As DbPcsTransaction
        Dim intSubOpId As Long

        tTransaction = FindExactTransaction(sorRequest, scConnection, stTransaction)
        If tTransaction IsNot Nothing Then
            ' Skipped silently when the row is already sold or already has a sub-operation record,
            ' so the same item is never sub-operated twice.
            If Not tTransaction.fldTransactionSold.GetValueOrDefault AndAlso DbPcsSubOperation.LoadByTransactionID(tTransaction.fldTransactionID, scConnection, stTransaction).Count <= 0 Then
                sorRequest.Count = tTransaction.fldTransactionPieces.GetValueOrDefault
                sorRequest.Weight = tTransaction.fldTransactionNetWeight
                If IsPacketLogicActive(scConnection, stTransaction) Then
                    ' The serial number serves as the ID looked up in CartonDetails;
                    ' fldTransactionCarton decides whether to sum a carton's packets or read a
                    ' single packet row.
                    Dim tplPacketQtyWgt = GetPacketQtyWgt(sorRequest.SerialNo.Value, tTransaction.fldTransactionCarton, sorRequest.Count, sorRequest.Weight, scConnection, stTransaction)
                    sorRequest.Count = tplPacketQtyWgt.Item1
                    sorRequest.Weight = tplPacketQtyWgt.Item2
                End If
                ' InsertRecord may still adjust the quantity through the pieces rules, but
                ' sorRequest keeps the value computed above.
                intSubOpId = InsertRecord(pProduct, sorRequest.Count, sorRequest.Weight, sorRequest.SerialNo, sorRequest.SubOpType, sorRequest.OperatorCode, True, scConnection, stTransaction)
                tTransaction.fldTransactionSold = True
                tTransaction.fldTransactionSubOp = True
                ' The note links the row to its sub-operation record, e.g. "Subop (5123)".
                tTransaction.fldTrasnactionNote = $"Subop ({intSubOpId})"
                tTransaction.fldTransactionCustomer = sorRequest.Customer
                tTransaction.fldTransactionStateID = g_intTransactionStateIDSold
                tTransaction.Save(scConnection, stTransaction)

                ' Pallet totals are refreshed here without any condition, unlike the sale path,
                ' which checks Config.TransactionUpdatePalletQuantities.
                UpdatePalletForTransactionID(tTransaction.fldTransactionID, scConnection, stTransaction)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the current quantity and weight from CartonDetails for a carton or a packet. It
    ''' falls back to the passed-in values when no unsold data is found or a column is NULL.
    ''' </summary>
    Public Shared Function GetPacketQtyWgt(
        lngSerialNo As Long, blnIsCarton As Boolean, intOrigCount As Integer, decOrigWeight As Decimal,
        scConnection As SqlClient.SqlConnection,
        stTransaction As SqlClient.SqlTransaction) As (Integer, Decimal)
        Dim strSql As String

        If blnIsCarton Then
            ' For a carton, sums current quantity and weight over its packets that are still
            ' unsold; COUNT(*) shows whether any such packet exists, since the sums are NULL when
            ' none do.
            strSql = "SELECT COUNT(*), SUM(cd.[CartonCurrentQuantity]) AS [Qty], SUM(cd.[CartonCurrentWeight]) AS [Weight]
FROM [CartonDetails] cd
INNER JOIN [Transaction] t ON cd.[PacketID] = t.[fldTransactionID]
WHERE cd.[CartonID] = @CartonID
AND t.[fldTransactionSold] = 0"
            Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                scCommand.Parameters.Add("@CartonID", SqlDbType.BigInt).Value = lngSerialNo
                Using sdrReader = scCommand.ExecuteReader
                    Try
                        ' Example: a carton with unsold packets of 2 pcs/1.5 kg and 3 pcs/2.0 kg
                        ' yields (5, 3.5); if every packet is sold, the count is 0 and the
                        ' original values come back unchanged.
                        If sdrReader.Read AndAlso sdrReader(0) > 0 Then
                            intOrigCount = If(sdrReader.IsDBNull(1), intOrigCount, sdrReader(1))
                            decOrigWeight = If(sdrReader.IsDBNull(2), decOrigWeight, sdrReader(2))
                        End If
                    Finally
                        sdrReader.Close()
                    End Try
                End Using
            End Using
        Else
            ' For a packet, its single CartonDetails row is used only while the packet's
            ' transaction is still unsold.
            strSql = "SELECT cd.[CartonCurrentQuantity], cd.[CartonCurrentWeight]
FROM [CartonDetails] cd
INNER JOIN [Transaction] t ON cd.[PacketID] = t.[fldTransactionID]
WHERE cd.[PacketID] = @PacketID
AND t.[fldTransactionSold] = 0"
            Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                scCommand.Parameters.Add("@PacketID", SqlDbType.BigInt).Value = lngSerialNo
                Using sdrReader = scCommand.ExecuteReader
                    Try
                        If sdrReader.Read Then
                            intOrigCount = If(sdrReader.IsDBNull(0), intOrigCount, sdrReader(0))
                            decOrigWeight = If(sdrReader.IsDBNull(1), decOrigWeight, sdrReader(1))
                        End If
                    Finally
                        sdrReader.Close()
                    End Try
                End Using
            End Using
        End If

        Return (intOrigCount, decOrigWeight)
    End Function

    ''' <summary>
    ''' Consumes up to sorRequest.Count units of a non-traceable product at one location and lowers
    ''' sorRequest.Count by the amount consumed, so the caller can try another location for the
    ''' remainder.
    ''' </summary>
    Private Shared Sub NonTraceableSubOp(pProduct As Product, lngFromPalletLocationID As Long, sorRequest As SubOpRequest, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Dim intStockQuantity As Integer
        Dim intSubOpQty As Integer
        Dim intSubOpID As Long
        Dim lstTransactions As List(Of DbPcsTransaction)

        ' Quantity mode: one sub-operation record covers the whole amount, and PerformSubOp draws
        ' the stock across rows. This mode is possible only when rows are not one per unit.
        If Config.NonTraceableSubOpCheckStockQty AndAlso Not Config.NonTraceablePerTransaction Then
            intStockQuantity = DbPcsTransaction.GetCurrentStock(sorRequest.ProductCode, lngFromPalletLocationID, scConnection, stTransaction)
            ' Example: stock 3 and a request for 5 gives 3 here, leaving Count at 2 for the next
            ' location; stock 0 still inserts a zero-quantity record.
            intSubOpQty = Math.Min(intStockQuantity, sorRequest.Count)
            ' False skips the pieces rules, so the recorded quantity equals the amount drawn.
            intSubOpID = InsertRecord(pProduct, intSubOpQty, sorRequest.Weight, sorRequest.SerialNo, sorRequest.SubOpType, sorRequest.OperatorCode, False, scConnection, stTransaction)
            PerformSubOp(pProduct.ProductCode, lngFromPalletLocationID, intSubOpQty, intSubOpID, scConnection, stTransaction)
            sorRequest.Count -= intSubOpQty
        Else
            If Config.NonTraceablePerTransaction Then
                lstTransactions = DbPcsTransaction.GetOldestTransactions(pProduct.ProductCode, lngFromPalletLocationID, sorRequest.Count, scConnection, stTransaction)
            Else
                lstTransactions = DbPcsTransaction.GetOldestSerials(pProduct.ProductCode, lngFromPalletLocationID, sorRequest.Count, scConnection, stTransaction)
            End If
            ' Each row taken counts as one unit.
            intSubOpQty = 1
            ' Row mode: each returned row becomes its own one-unit sub-operation record and is
            ' marked sold and sub-operated.
            For Each tTransaction In lstTransactions
                ' sorRequest.Weight is recorded on every per-row record, and product stock is
                ' lowered by that weight on each one.
                intSubOpID = InsertRecord(pProduct, intSubOpQty, sorRequest.Weight, sorRequest.SerialNo, sorRequest.SubOpType, sorRequest.OperatorCode, False, scConnection, stTransaction)
                tTransaction.fldTransactionSold = True
                tTransaction.fldTransactionSubOp = True
                tTransaction.fldTrasnactionNote = $"Subop ({intSubOpID})"
                tTransaction.fldTransactionCustomer = sorRequest.Customer
                tTransaction.fldTransactionStateID = g_intTransactionStateIDSold
                tTransaction.Save(scConnection, stTransaction)

                UpdatePalletForTransactionID(tTransaction.fldTransactionID, scConnection, stTransaction)
            Next
            ' Count drops by the number of rows actually returned, which can be fewer than
            ' requested.
            sorRequest.Count -= lstTransactions.Count
        End If
    End Sub

    ''' <summary>
    ''' Draws intQtyToConsume from the location's unsold rows, oldest first. Each draw lowers a
    ''' row's StockQty, raises StockConsumed and records the sub-operation's share in the row's JSON
    ''' note; rows that reach zero are flagged sold. Returns the total consumed, which falls short
    ''' of the request when stock runs out.
    ''' </summary>
    Private Shared Function PerformSubOp(strProductCode As String, lngFromPalletLocationID As Long, intQtyToConsume As Integer, lngSubOpID As Long, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Integer
        Dim lstCartons As List(Of Carton)
        Dim intQtyConsumed As Integer
        Dim intTotalQtyConsumed As Integer

        lstCartons = Carton.GetCartons(strProductCode, lngFromPalletLocationID, scConnection, stTransaction)
        For Each crtCarton In lstCartons
            If intQtyToConsume <= 0 Then
                Exit For
            End If

            ' Example: to take 7 from rows holding 5 and 4, the first row goes to 0 and is flagged
            ' sold, the second drops to 2, and 7 is returned.
            intQtyConsumed = Math.Min(intQtyToConsume, crtCarton.StockQty)
            crtCarton.StockQty -= intQtyConsumed
            crtCarton.StockConsumed += intQtyConsumed
            If crtCarton.StockQty <= 0 Then
                crtCarton.TransactionSold = True
                crtCarton.StockQty = 0
            End If
            ' Repeated draws for the same sub-operation ID add to one entry rather than creating
            ' duplicates.
            crtCarton.TransactionNote.AddOrUpdateSubOp(lngSubOpID, intQtyConsumed)
            intQtyToConsume -= intQtyConsumed
            intTotalQtyConsumed += intQtyConsumed

            ' Saves the row straight away, with the note text "Subop".
            crtCarton.UpdateCarton("Subop", scConnection, stTransaction)
        Next
        ' After the loop, every fetched row's transaction is saved again as a list, including rows
        ' not reached because the quantity was already met.
        DbPcsTransaction.Save(lstCartons.Select(Function(c) c.Transaction).ToList, scConnection, stTransaction)
        Return intTotalQtyConsumed
    End Function
#End Region

#Region "Helper Methods"
    ''' <summary>
    ''' Creates and saves one sub-operation record and lowers product stock by its quantity and
    ''' weight. For serialised requests it also clears the batch on the referenced transaction,
    ''' subject to product-type include/exclude lists. Returns the new sub-operation ID, read after
    ''' Save.
    ''' </summary>
    Private Shared Function InsertRecord(pProduct As Product, intQuantity As Integer, decWeight As Decimal, lngSerialNo As Long?, ptProductType As DbPcsProductType, shtOperatorCode As Short, blnDoPiecesDependant As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Long
        Dim tTransaction As DbPcsTransaction = Nothing
        Dim tSubOperation As DbPcsSubOperation
        ' Pieces rules: a product not dependent on pieces always records 1. A pieces-dependent
        ' product with more than one piece raises a quantity of 0 or 1 to its piece count, e.g.
        ' Pieces 6 turns 1 into 6, while 4 stays 4.
        If blnDoPiecesDependant Then
            If pProduct.PiecesDependent = False Then
                intQuantity = 1
            ElseIf pProduct.PiecesDependent AndAlso pProduct.Pieces > 1 Then
                If intQuantity <= 1 Then
                    intQuantity = pProduct.Pieces.Value
                End If
            End If
        End If

        tSubOperation = New DbPcsSubOperation
        tSubOperation.fldSubOperationDate = Date.Now
        tSubOperation.fldSubOperationWeight = decWeight
        tSubOperation.fldSubOperationCount = intQuantity
        tSubOperation.fldOperatorCode = shtOperatorCode
        tSubOperation.fldProductTypeID = ptProductType.fldProductTypeID
        ' The serial number is stored as the referenced transaction ID; it is Nothing for requests
        ' without a serial.
        tSubOperation.fldSubOperationTransactionID = lngSerialNo
        tSubOperation.fldSubOperationProductEAN = CType(pProduct.Barcode, Long)
        tSubOperation.fldSubOperationProcessed = True
        tSubOperation.SubOperationMachineName = My.Computer.Name
        tSubOperation.fldSubOperationProductCode = pProduct.ProductCode
        tSubOperation.Save(scConnection, stTransaction)

        ' Product stock is reduced by the adjusted quantity, so the pieces rules affect stock as
        ' well as the record.
        DbPcsProduct.RemoveItemFromStockByProductCode(pProduct.ProductCode, intQuantity, decWeight, scConnection, stTransaction)

        If lngSerialNo IsNot Nothing Then
            ' The include list wins when it is non-empty: only listed product types clear the
            ' batch. Otherwise a non-empty exclude list clears it for all but the listed types,
            ' and with both lists empty every type clears it.
            If Config.SubOpBatchRemovalIncludeProductType.Count > 0 Then
                If Config.SubOpBatchRemovalIncludeProductType.Contains(ptProductType.fldProductTypeDescription) Then
                    tTransaction = DbPcsTransaction.LoadByID(lngSerialNo.Value, scConnection, stTransaction)
                End If
            ElseIf Config.SubOpBatchExcludeProductType.Count > 0 Then
                If Not Config.SubOpBatchExcludeProductType.Contains(ptProductType.fldProductTypeDescription) Then
                    tTransaction = DbPcsTransaction.LoadByID(lngSerialNo.Value, scConnection, stTransaction)
                End If
            Else
                tTransaction = DbPcsTransaction.LoadByID(lngSerialNo.Value, scConnection, stTransaction)
            End If
            If tTransaction IsNot Nothing Then
                If tTransaction.fldBatchID IsNot Nothing Then
                    ' Saves only when a non-zero batch is set, so an already cleared row is not
                    ' written again.
                    If tTransaction.fldBatchID <> 0 Then
                        tTransaction.fldBatchID = 0
                        tTransaction.Save(scConnection, stTransaction)
                    End If
                End If
            End If
        End If

        Return tSubOperation.fldSubOperationID
    End Function

    ''' <summary>
    ''' Fetches candidates and returns the first one, in list order, that passes the match rules, or
    ''' Nothing when none does. Which rule applies depends on each candidate's external serial.
    ''' </summary>
    Private Shared Function FindExactTransaction(trRequest As TransactionRequest, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Dim lstTransactions As List(Of DbPcsTransaction)
        Dim tTransaction As DbPcsTransaction = Nothing

        lstTransactions = DbPcsTransaction.FindTransactions(trRequest.ProductCode, trRequest.SerialNo, trRequest.ExternalSerial, trRequest.FullBarcode, scConnection, stTransaction)

        For Each tPotential As DbPcsTransaction In lstTransactions
            ' An external serial equal to the full scanned barcode is an immediate match.
            If tPotential.fldExternalSerial = trRequest.FullBarcode Then
                tTransaction = tPotential
                Exit For
            Else
                ' When the candidate's external serial contains the parsed serial, a matching
                ' use-by date or, failing that, production date is still needed to accept it.
                If Not String.IsNullOrEmpty(tPotential.fldExternalSerial) AndAlso tPotential.fldExternalSerial.Contains(trRequest.ExternalSerial) Then
                    If trRequest.UseByDate IsNot Nothing Then
                        If tPotential.fldTransactionExpiryDate = trRequest.UseByDate.Value Then
                            tTransaction = tPotential
                            Exit For
                        End If
                    End If
                    If trRequest.ProductionDate IsNot Nothing Then
                        If tPotential.fldTransactionDateTime = trRequest.ProductionDate.Value Then
                            tTransaction = tPotential
                            Exit For
                        End If
                    End If
                Else
                    ' Otherwise the candidate matches when its ID equals the parsed serial number,
                    ' or when its date-time equals the production date.
                    If trRequest.SerialNo IsNot Nothing Then
                        If tPotential.fldTransactionID = trRequest.SerialNo.Value Then
                            tTransaction = tPotential
                            Exit For
                        End If
                    End If
                    If trRequest.ProductionDate IsNot Nothing Then
                        If tPotential.fldTransactionDateTime = trRequest.ProductionDate.Value Then
                            tTransaction = tPotential
                            Exit For
                        End If
                    End If
                End If
            End If
        Next

        Return tTransaction
    End Function

    ''' <summary>
    ''' Packet/carton features count as active exactly when a dbo.CartonDetails table exists in the
    ''' connected database; LIKE without wildcards acts here as an equality test.
    ''' </summary>
    Private Shared Function IsPacketLogicActive(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Boolean
        Dim strSql As String

        strSql = "SELECT COUNT(*)
FROM [INFORMATION_SCHEMA].[TABLES]
WHERE [TABLE_SCHEMA] = 'dbo'
AND [TABLE_NAME] LIKE 'CartonDetails'"
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            Return CInt(scCommand.ExecuteScalar) > 0
        End Using
    End Function

    Private Shared Sub UpdatePalletForTransactionID(lngTransactionID As Long, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Dim strSql As String

        ' Finds the pallet holding this row; with none, @fldPalletID stays -1 and the rest is
        ' skipped. It recounts the pallet's unsold rows and weight plus its all-row totals. When
        ' no unsold rows remain, it moves the pallet to a location whose description contains
        ' "sold"; if no such location exists, ISNULL keeps the current one.
        strSql = "DECLARE @fldPalletID AS BIGINT = -1;
DECLARE @PalletQty AS SMALLMONEY = 0;
DECLARE @PalletWgt AS SMALLMONEY = 0;
DECLARE @TotalPalletQty AS INT = 0;
DECLARE @TotalPalletWgt AS NUMERIC(18,4) = 0;
DECLARE @PalletLocationID AS BIGINT = NULL;

SELECT @fldPalletID = fldPalletID FROM PalletDetails WHERE fldTransactionID = @fldTransactionID;
IF @fldPalletID > -1
BEGIN
    SELECT @PalletQty = ISNULL(COUNT(t.[fldTransactionID]), 0), @PalletWgt = ISNULL(SUM(t.[fldTransactionNetWeight]), 0)
    FROM [PALLET] p
    INNER JOIN [PalletDetails] pd ON pd.[fldPalletID] = p.[fldPalletID]
    INNER JOIN [TRANSACTION] t ON t.[fldTransactionID] = pd.[fldTransactionID]
    WHERE p.[fldPalletID] = @fldPalletID AND t.[fldTransactionSold] = 0;

    IF @PalletQty = 0
        SELECT @PalletLocationID = [fldPalletLocationID] FROM [PalletLocation] WHERE [fldPalletLocationDescription] LIKE '%sold%';

    SELECT @TotalPalletQty = ISNULL(COUNT(t.[fldTransactionID]), 0), @TotalPalletWgt = ISNULL(SUM(t.[fldTransactionNetWeight]), 0)
    FROM [PALLET] p
    INNER JOIN [PalletDetails] pd ON pd.[fldPalletID] = p.[fldPalletID]
    INNER JOIN [TRANSACTION] t ON t.[fldTransactionID] = pd.[fldTransactionID]
    WHERE p.[fldPalletID] = @fldPalletID;

    UPDATE [Pallet]
    SET [fldPalletQuantity] = @PalletQty, [fldPalletWeight] = @PalletWgt, [PalletTotalQty] = @TotalPalletQty, [PalletTotalWgt] = @TotalPalletWgt, [fldPalletLocationID] = ISNULL(@PalletLocationID, [fldPalletLocationID])
    WHERE [fldPalletID] = @fldPalletID;
END"
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngTransactionID
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Set-based form of UpdatePalletForTransactionID for many rows: the IDs are bulk-copied into a
    ''' session temp table, and one statement recalculates each distinct pallet involved.
    ''' </summary>
    Private Shared Sub UpdatePalletForTransactionIDList(lstTransactionIDs As List(Of Long), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Dim strSql As String

        ' A # temp table lives only in this connection's session, so the create, bulk copy, update
        ' and drop must all use the same connection and transaction.
        strSql = "CREATE TABLE #Source ([TransactionID] BIGINT NOT NULL)"
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
            scCommand.ExecuteNonQuery()
        End Using
        Try
            Using dtSource As New DataTable
                dtSource.Columns.Add("TransactionID", GetType(Long))
                For Each lngTransactionID In lstTransactionIDs
                    dtSource.Rows.Add(lngTransactionID)
                Next
                ' The open transaction must be passed; SqlBulkCopy on a connection with an active
                ' transaction fails without it.
                Using sbcCopier As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    ' Maps the single DataTable column to the single temp table column by ordinal.
                    sbcCopier.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(0, 0))
                    sbcCopier.DestinationTableName = "#Source"
                    sbcCopier.WriteToServer(dtSource)
                End Using
            End Using

            ' Duplicate IDs, or several IDs on one pallet, collapse through GROUP BY, so each
            ' pallet is updated once; IDs not on any pallet are ignored. A pallet keeps its
            ' location while it has unsold rows and moves to the "sold" location when it has none.
            strSql = "-- Get PalletLocationID value for sold items
DECLARE @PalletLocationIDSold BIGINT;
SELECT @PalletLocationIDSold = [fldPalletLocationID] FROM [PalletLocation] WHERE [fldPalletLocationDescription] LIKE '%sold%';

-- Get unique PalletIDs that each transaction is on
DECLARE @PalletIDs TABLE ([PalletID] BIGINT NOT NULL);
INSERT INTO @PalletIDs ([PalletID])
SELECT pd.[fldPalletID]
FROM #Source s
INNER JOIN [PalletDetails] pd ON pd.[fldTransactionID] = s.[TransactionID]
GROUP BY pd.[fldPalletID];

-- Get new stock counts for each of the pallets
WITH [ctePalletData] AS (
	SELECT p.[fldPalletID], ISNULL(SUM(CASE WHEN t.[fldTransactionSold] = 0 THEN 1 ELSE 0 END), 0) AS [PalletQty],
	ISNULL(SUM(CASE WHEN t.[fldTransactionSold] = 0 THEN t.[fldTransactionNetWeight] ELSE 0 END), 0) AS [PalletWgt],
	ISNULL(COUNT(*), 0) AS [TotalPalletQty],
	ISNULL(SUM(t.[fldTransactionNetWeight]), 0) AS [TotalPalletWgt],
	CASE WHEN ISNULL(SUM(CASE WHEN t.[fldTransactionSold] = 0 THEN 1 ELSE 0 END), 0) > 0 THEN p.[fldPalletLocationID] ELSE ISNULL(@PalletLocationIDSold, p.[fldPalletLocationID]) END AS [PalletLocationID]
	FROM [PALLET] p
	INNER JOIN [PalletDetails] pd ON pd.[fldPalletID] = p.[fldPalletID]
	INNER JOIN [TRANSACTION] t ON t.[fldTransactionID] = pd.[fldTransactionID]
	INNER JOIN @PalletIDs pid ON p.[fldPalletID] = pid.[PalletID]
	GROUP BY p.[fldPalletID], p.[fldPalletLocationID]
)
UPDATE p
SET p.[fldPalletQuantity] = pd.[PalletQty],
p.[fldPalletWeight] = pd.[PalletWgt],
p.[PalletTotalQty] = pd.[TotalPalletQty],
p.[PalletTotalWgt] = pd.[TotalPalletWgt],
p.[fldPalletLocationID] = pd.[PalletLocationID]
FROM [Pallet] p
INNER JOIN [ctePalletData] pd ON pd.[fldPalletID] = p.[fldPalletID]"
            Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                scCommand.ExecuteNonQuery()
            End Using
        Finally
            ' Dropped in Finally so a failed copy or update does not leave #Source behind, which
            ' would make the next CREATE TABLE on this session fail.
            strSql = "DROP TABLE #Source"
            Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                scCommand.ExecuteNonQuery()
            End Using
        End Try
    End Sub
#End Region

#Region "Classes"
    ''' <summary>
    ''' Wraps one unsold transaction row whose stock is drawn down in place. It copies the row's
    ''' counters and JSON note into editable properties, and UpdateCarton writes them back.
    ''' </summary>
    Private Class Carton
        Public ReadOnly Property TransactionID As Long
        Public Property StockQty As Integer
        Public Property StockConsumed As Integer
        Public ReadOnly Property TransactionDateTime As Date
        Public ReadOnly Property TransactionNote As CartonNote
        Public Property TransactionSold As Boolean
        Public ReadOnly Property Transaction As DbPcsTransaction

        Public Sub New(tTransaction As DbPcsTransaction)
            _Transaction = tTransaction
            _TransactionID = tTransaction.fldTransactionID
            ' As elsewhere, an unset StockQty means the full piece count is still available.
            StockQty = Convert.ToInt32(If(tTransaction.StockQty, tTransaction.fldTransactionPieces))
            StockConsumed = Convert.ToInt32(tTransaction.StockConsumed.GetValueOrDefault)
            _TransactionDateTime = tTransaction.fldTransactionDateTime
            ' An empty note starts a fresh CartonNote; otherwise the stored JSON is parsed.
            _TransactionNote = If(String.IsNullOrEmpty(tTransaction.NonTraceableNote), New CartonNote, Newtonsoft.Json.JsonConvert.DeserializeObject(Of CartonNote)(tTransaction.NonTraceableNote))
            TransactionSold = tTransaction.fldTransactionSold.GetValueOrDefault
        End Sub

        ''' <summary>
        ''' Selects unsold rows of the product at the location with positive stock, oldest first,
        ''' which sets the draw order in PerformSubOp.
        ''' </summary>
        Public Shared Function GetCartons(strProductCode As String, lngPalletLocationID As Long, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As List(Of Carton)
            Dim strSql As String
            Dim objOrdinals As DbPcsTransaction.Ordinals
            Dim lstCartons As New List(Of Carton)

            ' The LEFT JOIN acts as an inner join, because the WHERE clause requires a location
            ' match on the joined table.
            strSql = $"SELECT {String.Join(", ", DbPcsTransaction.GetSelectFieldList("t", Nothing))}
FROM [Transaction] t
LEFT JOIN [TransactionAdditional] ta ON ta.[fldTransactionID] = t.[fldTransactionID]
WHERE ta.[fldPalletLocationID] = @fldPalletLocationID
AND t.[fldProductCode] = @fldProductCode
AND ISNULL(t.[fldTransactionSold], 0) = 0
AND ISNULL(ta.[fldPalletLocationID], 0) = @fldPalletLocationID
AND ISNULL(t.[StockQty], t.[fldTransactionPieces]) > 0
ORDER BY t.[fldTransactionDateTime] ASC"
            Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strProductCode
                scCommand.Parameters.Add("@fldPalletLocationID", SqlDbType.BigInt).Value = lngPalletLocationID
                Using sdrReader = scCommand.ExecuteReader
                    Try
                        ' Column ordinals are resolved once from the reader and reused for each
                        ' row.
                        objOrdinals = New DbPcsTransaction.Ordinals(sdrReader, Nothing)
                        While sdrReader.Read
                            lstCartons.Add(New Carton(New DbPcsTransaction(sdrReader, objOrdinals)))
                        End While
                    Finally
                        sdrReader.Close()
                    End Try
                End Using
            End Using

            Return lstCartons
        End Function

        ''' <summary>
        ''' Copies the edited counters, the note JSON and the sold flag back onto the wrapped
        ''' transaction, sets its note text, and saves it.
        ''' </summary>
        Public Sub UpdateCarton(strTransactionNote As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
            Transaction.StockQty = StockQty
            Transaction.StockConsumed = StockConsumed
            Transaction.NonTraceableNote = Newtonsoft.Json.JsonConvert.SerializeObject(TransactionNote)
            Transaction.fldTransactionSold = TransactionSold
            Transaction.fldTrasnactionNote = strTransactionNote
            Transaction.Save(scConnection, stTransaction)
        End Sub
    End Class
    ''' <summary>
    ''' JSON-stored record of transfers, sub-operations and orders applied to a row's stock; the
    ''' methods here edit only the sub-operation list.
    ''' </summary>
    Private Class CartonNote
        Public Class Transfer
            Public Property TransactionID As Long
            Public Property TransferQty As Integer
            Public Property TransferFromLocationID As Long
        End Class
        Public Class SubOperation
            Public Property SubOpID As Long
            Public Property SubOperationQty As Integer
        End Class
        Public Class Order
            Public Property OrderID As Long
            Public Property OrderQty As Integer
        End Class

        ''' <summary>
        ''' These get-only lists are filled in place when Json.NET deserialises, so their
        ''' initialisers are what receive the stored entries.
        ''' </summary>
        Public ReadOnly Property Transfers As New List(Of Transfer)
        Public ReadOnly Property SubOperations As New List(Of SubOperation)
        Public ReadOnly Property Orders As New List(Of Order)
        ''' <summary>
        ''' Excluded from the JSON, so it tracks edits in memory only; AddOrUpdateSubOp sets it,
        ''' while DecreaseSubOp leaves it unchanged.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore> Public Property Modified As Boolean

        Public Sub AddOrUpdateSubOp(lngSubOpID As Long, intQty As Integer)
            Dim sosExists = SubOperations.FirstOrDefault(Function(so) so.SubOpID = lngSubOpID)
            If sosExists Is Nothing Then
                SubOperations.Add(New SubOperation With {.SubOpID = lngSubOpID, .SubOperationQty = intQty})
            Else
                sosExists.SubOperationQty += intQty
            End If
            Modified = True
        End Sub

        ''' <summary>
        ''' Unknown IDs are ignored. An entry that falls to 0 or below is removed, e.g. 5 minus 7
        ''' removes it.
        ''' </summary>
        Public Sub DecreaseSubOp(lngSubOpID As Long, intQty As Integer)
            Dim sosExists = SubOperations.FirstOrDefault(Function(so) so.SubOpID = lngSubOpID)
            If sosExists IsNot Nothing Then
                sosExists.SubOperationQty -= intQty

                If sosExists.SubOperationQty <= 0 Then
                    SubOperations.Remove(sosExists)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns 0 when the ID has no entry.
        ''' </summary>
        Public Function GetSubOpQty(lngSubOpID As Long) As Integer
            Return If((SubOperations.FirstOrDefault(Function(so) so.SubOpID = lngSubOpID))?.SubOperationQty, 0)
        End Function
    End Class
#End Region

#Region "Request Classes"
    ''' <summary>
    ''' Fields taken from a scanned barcode, which FindExactTransaction matches against stored
    ''' transactions.
    ''' </summary>
    Public Class TransactionRequest
        Public Property ProductCode As String
        Public Property FullBarcode As String
        Public Property SerialNo As Long?
        Public Property ExternalSerial As String
        Public Property ProductionDate As Date?
        Public Property UseByDate As Date?
    End Class
    Public Class SaleRequest
        Inherits TransactionRequest
        Public Property Count As Integer
        ''' <summary>
        ''' Nullable here: a missing weight skips the exact-weight lookup and counts as 0 in the
        ''' stock reduction.
        ''' </summary>
        Public Property Weight As Decimal?
        Public Property OperatorCode As Short
        Public Property Customer As String

        ''' <summary>
        ''' Builds a request from a scanned barcode. The plain fields are assigned after the parse,
        ''' so they are filled even when parsing fails.
        ''' </summary>
        Public Shared Function FromBarcode(strProductCode As String, strOriginalBarcode As String, intCount As Integer, decWeight As Decimal, shtOperatorCode As Short, strCustomer As String) As SaleRequest
            Dim srRequest As New SaleRequest
            Dim eanLogic As Valtatia.Barcoding.Parsing.EAN128
            Dim lngSerial As Long

            ' Only barcodes longer than 14 characters are parsed as EAN-128; shorter ones leave
            ' the serial and date fields Nothing.
            If strOriginalBarcode IsNot Nothing AndAlso strOriginalBarcode.Length > 14 Then
                ' Any parse exception is swallowed, keeping whichever of the fields below were
                ' already assigned.
                Try
                    eanLogic = New Valtatia.Barcoding.Parsing.EAN128(strOriginalBarcode, False)
                    ' SerialNo is set only when the parsed serial is numeric; ExternalSerial keeps
                    ' the raw text either way.
                    If Long.TryParse(eanLogic.SerialNo, lngSerial) Then
                        srRequest.SerialNo = lngSerial
                    End If
                    srRequest.ExternalSerial = eanLogic.SerialNo
                    srRequest.ProductionDate = eanLogic.ProductionDate
                    srRequest.UseByDate = eanLogic.BestBeforeDate
                Catch
                End Try
            End If

            srRequest.ProductCode = strProductCode
            srRequest.FullBarcode = strOriginalBarcode
            srRequest.Count = intCount
            srRequest.Weight = decWeight
            srRequest.OperatorCode = shtOperatorCode
            srRequest.Customer = strCustomer

            Return srRequest
        End Function
    End Class
    Public Class SubOpRequest
        Inherits TransactionRequest
        Public Property Count As Integer
        ''' <summary>
        ''' Not nullable, unlike SaleRequest.Weight; ProcessSubOpRequestWithSerialNo overwrites it
        ''' from the matched transaction.
        ''' </summary>
        Public Property Weight As Decimal
        Public Property SubOpType As DbPcsProductType
        Public Property OperatorCode As Short
        Public Property Customer As String

        ''' <summary>
        ''' Same parsing and fallback behaviour as SaleRequest.FromBarcode, with the sub-operation
        ''' product type added.
        ''' </summary>
        Public Shared Function FromBarcode(strProductCode As String, strOriginalBarcode As String, intCount As Integer, decWeight As Decimal, ptSubOpType As DbPcsProductType, shtOperatorCode As Short, strCustomer As String) As SubOpRequest
            Dim srRequest As New SubOpRequest
            Dim eanLogic As Valtatia.Barcoding.Parsing.EAN128
            Dim lngSerial As Long

            If strOriginalBarcode IsNot Nothing AndAlso strOriginalBarcode.Length > 14 Then
                Try
                    eanLogic = New Valtatia.Barcoding.Parsing.EAN128(strOriginalBarcode, False)
                    If Long.TryParse(eanLogic.SerialNo, lngSerial) Then
                        srRequest.SerialNo = lngSerial
                    End If
                    srRequest.ExternalSerial = eanLogic.SerialNo
                    srRequest.ProductionDate = eanLogic.ProductionDate
                    srRequest.UseByDate = eanLogic.BestBeforeDate
                Catch

                End Try
            End If

            srRequest.ProductCode = strProductCode
            srRequest.FullBarcode = strOriginalBarcode
            srRequest.Count = intCount
            srRequest.Weight = decWeight
            srRequest.SubOpType = ptSubOpType
            srRequest.OperatorCode = shtOperatorCode
            srRequest.Customer = strCustomer

            Return srRequest
        End Function
    End Class
#End Region
End Class
