Imports System.Data.SqlClient
Imports GalneVan

''' <summary>The data layer's jobs on the SQL Server stand-in, through the program's own classes.</summary>
Public Class DataLayerTests
    <Fact>
    Public Sub ConfigValuesAreWrittenAndReadBack()
        ' Create returns the connection string of a fresh database. Tests that discard the string
        ' go on to call connectionless overloads and expect them to see this same database.
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            ' A key that was never set reads as Nothing.
            Assert.Null(DbPcsConfig.GetConfig("POSTestKey", scConnection))
            DbPcsConfig.SetConfig("POSTestKey", "first", "a test value", scConnection)
            ' Setting the same key twice overwrites the value, so the read returns "second".
            DbPcsConfig.SetConfig("POSTestKey", "second", "a test value", scConnection)
            Assert.Equal("second", DbPcsConfig.GetConfig("POSTestKey", scConnection))
        End Using
    End Sub

    ''' <summary>
    ''' Supplies code, name and optional city and fixes the other arguments. The 10 passed here
    ''' comes back as the customer's points.
    ''' </summary>
    Private Shared Function InsertCustomer(strCode As String, strName As String, Optional strCity As String = Nothing) As Long
        Return clsDbCustomer.Insert(strCode, strName, Nothing, strCity, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, True, 10, True, Nothing, Nothing)
    End Function

    <Fact>
    Public Sub CustomerInsertReturnsTheIdentityAndIsReadByKeyLikeAndSorted()
        TillDatabase.Create()
        Dim lngFirst = InsertCustomer("C1", "Zelda Brown", "Hobart")
        Dim lngSecond = InsertCustomer("C2", "Adam Browning")
        InsertCustomer("C3", "Carl Smith")
        ' Consecutive inserts get consecutive identity values.
        Assert.Equal(lngFirst + 1, lngSecond)

        Dim drCustomer = clsDbCustomer.GetDataRow(lngSecond)
        Assert.Equal("Adam Browning", drCustomer.fldCustomerName)
        ' A city of Nothing is stored as NULL and is detected with IsNull instead of reading the
        ' value.
        Assert.True(drCustomer.IsfldCustomerCityNull())
        Assert.Equal(10L, drCustomer.fldCustomerPoints)

        ' The LIKE parameter matches "Brown" anywhere in the name. Descending order by name puts
        ' the name starting with Z first.
        Dim dtLike = clsDbCustomer.GetDataTableLikeSort("[fldCustomerName] DESC", clsDbCustomer.LikeParamfldCustomerName("Brown"))
        Assert.Equal({"Zelda Brown", "Adam Browning"}, dtLike.Select(Function(dr) dr.fldCustomerName).ToArray())

        Dim dtSorted = clsDbCustomer.GetDataTableSort("[fldCustomerCode] DESC")
        Assert.Equal({"C3", "C2", "C1"}, dtSorted.Select(Function(dr) dr.fldCustomerCode).ToArray())
    End Sub

    <Fact>
    Public Sub CustomerRowsAreUpdatedFilledAndDeleted()
        TillDatabase.Create()
        Dim lngID = InsertCustomer("C1", "Zelda Brown")
        InsertCustomer("C2", "Adam Browning")

        ' Update with a single parameter changes only that column of the row with this key.
        clsDbCustomer.Update(lngID, clsDbCustomer.ParamfldCustomerName("Zelda Green"))
        Dim drCustomer = clsDbCustomer.GetDataRow(lngID)
        Assert.Equal("Zelda Green", drCustomer.fldCustomerName)
        drCustomer.fldCustomerCity = "Launceston"
        ' A changed typed row can be written back whole with the row overload of Update.
        clsDbCustomer.Update(drCustomer)
        Assert.Equal("Launceston", clsDbCustomer.GetDataRow(lngID).fldCustomerCity)

        Dim dsCustomer As New clsDsCustomer()
        ' Fills the typed data set ordered by code, so the renamed C1 row is first.
        clsDbCustomer.FillSort(dsCustomer, "[fldCustomerCode]")
        Assert.Equal(2, dsCustomer.Customer.Count)
        Assert.Equal("Zelda Green", dsCustomer.Customer(0).fldCustomerName)

        clsDbCustomer.Delete(lngID)
        ' A deleted key reads back as Nothing.
        Assert.Null(clsDbCustomer.GetDataRow(lngID))
        Assert.Equal(1, clsDbCustomer.GetDataTable().Count)
    End Sub

    <Fact>
    Public Sub StartUpConfigIsSeededFromDefaultsThenSavedAndReloaded()
        Dim strConnection = TillDatabase.Create()
        Dim cmFirst As New ConfigManager()
        ' Loading from a fresh database seeds the defaults into the Config table, for example
        ' POSEnableDatabaseLog as "True".
        cmFirst.LoadConfig(strConnection)
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            Assert.Equal("True", DbPcsConfig.GetConfig("POSEnableDatabaseLog", scConnection))
        End Using

        cmFirst.DatabaseLogLevel = Valtatia.Logging.LogLevel.Warning
        cmFirst.DebugLogEFTCalls = False
        cmFirst.SQLConnectionSMS = "Data Source=.;Initial Catalog=Sms"
        ' Saving and then loading into a new manager must bring back an enum, a boolean and a
        ' string unchanged.
        cmFirst.SaveConfig(strConnection)

        Dim cmSecond As New ConfigManager()
        cmSecond.LoadConfig(strConnection)
        Assert.Equal(Valtatia.Logging.LogLevel.Warning, cmSecond.DatabaseLogLevel)
        Assert.False(cmSecond.DebugLogEFTCalls)
        Assert.Equal("Data Source=.;Initial Catalog=Sms", cmSecond.SQLConnectionSMS)
    End Sub

    Private Shared Function NewOperator(shtCode As Short, strName As String) As DbPcsOperator
        ' Each operator gets a random privilege GUID and a five-minute timeout.
        Return New DbPcsOperator() With {.fldOperatorCode = shtCode, .fldOperatorName = strName, .fldOperatorActive = True, .OperatorPreviledge = Guid.NewGuid(), .OperatorTimeout = TimeSpan.FromMinutes(5)}
    End Function

    <Fact>
    Public Sub OperatorIsSavedLoadedChangedAndSavedAgain()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            ' Save inserts a new operator. The later Save on the loaded copy with the same code 7
            ' must update it instead.
            NewOperator(7, "Ann").Save(scConnection)
            Dim opLoaded = DbPcsOperator.LoadByID(7, scConnection)
            Assert.Equal("Ann", opLoaded.fldOperatorName)
            Assert.Equal(TimeSpan.FromMinutes(5), opLoaded.OperatorTimeout)

            opLoaded.fldOperatorName = "Anne"
            opLoaded.fldOperatorActive = False
            opLoaded.Save(scConnection)
            Dim opReloaded = DbPcsOperator.LoadByID(7, scConnection)
            Assert.Equal("Anne", opReloaded.fldOperatorName)
            Assert.False(opReloaded.fldOperatorActive)
            ' The privilege GUID must be unchanged by the update.
            Assert.Equal(opLoaded.OperatorPreviledge, opReloaded.OperatorPreviledge)
        End Using
    End Sub

    <Fact>
    Public Sub OperatorsAreBulkMergedInsertedUpdatedAndSynced()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            ' The list form of Save returns counts of what it did; three new operators give
            ' Inserted = 3.
            Dim chInsert = DbPcsOperator.Save(New List(Of DbPcsOperator) From {NewOperator(1, "Ann"), NewOperator(2, "Bob"), NewOperator(3, "Cy")}, scConnection)
            Assert.Equal(3, chInsert.Inserted)

            Dim lstOperators = DbPcsOperator.LoadAll(scConnection).OrderBy(Function(op) op.fldOperatorCode).ToList()
            Assert.Equal({"Ann", "Bob", "Cy"}, lstOperators.Select(Function(op) op.fldOperatorName).ToArray())
            lstOperators(1).fldOperatorName = "Rob"
            lstOperators.Add(NewOperator(4, "Di"))
            ' Three loaded operators, one renamed, plus one new give 1 inserted, 1 updated and 0
            ' deleted, so unchanged rows are not counted as updates.
            Dim chSave = DbPcsOperator.Save(lstOperators, scConnection)
            Assert.Equal({1, 1, 0}, {chSave.Inserted, chSave.Updated, chSave.Deleted})
            Assert.Equal("Rob", DbPcsOperator.LoadByID(2, scConnection).fldOperatorName)

            ' Sync with only the first two operators deletes the other two, which Save never does.
            Dim chSync = DbPcsOperator.Sync(lstOperators.Take(2).ToList(), scConnection)
            Assert.Equal(2, chSync.Deleted)
            Assert.Equal(2, DbPcsOperator.LoadAll(scConnection).Count)
        End Using
    End Sub

    <Fact>
    Public Sub OrderByTextIsRefusedBeforeTheQueryAndUnknownColumnsByTheServer()
        Dim strConnection = TillDatabase.Create()
        InsertCustomer("C1", "Zelda Brown")
        ' A second statement after a semicolon is refused before the query reaches the server. The
        ' refusal is an ApplicationException wrapping an "Invalid ORDER BY" message.
        Dim exInjected = Assert.Throws(Of ApplicationException)(Function() clsDbCustomer.GetDataTableSort("[fldCustomerName]; DELETE FROM [Customer]"))
        Assert.Contains("Invalid ORDER BY", exInjected.InnerException.Message)
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            ' A function call is not an allowed sort shape and fails with an inner
            ' ArgumentException.
            Dim exShape = Assert.Throws(Of ApplicationException)(Function() clsDbCustomer.GetDataTableSort("LEN(fldCustomerName)", scConnection, CType(Nothing, SqlTransaction)))
            Assert.IsType(Of ArgumentException)(exShape.InnerException)
            ' A well-formed but unknown column passes the local check and is refused by the
            ' server, so the inner exception is a SqlException.
            Dim exColumn = Assert.Throws(Of ApplicationException)(Function() clsDbCustomer.GetDataTableSort("[NoSuchColumn] DESC", scConnection, CType(Nothing, SqlTransaction)))
            Assert.IsType(Of SqlException)(exColumn.InnerException)
        End Using
        ' The single customer is still there, so none of the refused sorts ran its DELETE.
        Assert.Equal(1, clsDbCustomer.GetDataTable().Count)
    End Sub

    <Fact>
    Public Sub ASortThatAppendsAStatementIsRefusedWhileAColumnListSorts()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            For Each strCode In {"P1", "P2"}
                ' Call lets Save be invoked directly on the new object. P1 gets barcode 111 and P2
                ' gets 222.
                Call New DbPcsProduct() With {.fldProductCode = strCode, .fldProductEANBarcode = If(strCode = "P1", 111, 222), .fldProductDescription = "Beef", .fldProductGeneralStatement = "", .fldProductActive = True}.Save(scConnection)
            Next
        End Using
        ' A comma-separated list mixing bracketed and plain names is accepted. Descending code
        ' order puts P2 first.
        Assert.Equal({"P2", "P1"}, clsDbProduct.GetDataTableSort("[fldProductCode] DESC, fldProductDescription").Select(Function(dr) dr.fldProductCode).ToArray())
        ' Text that follows a column name without a comma is refused, and both products remain.
        Dim exAppended = Assert.Throws(Of ApplicationException)(Function() clsDbProduct.GetDataTableSort("fldProductCode DELETE FROM [Product]"))
        Assert.Contains("Invalid ORDER BY", exAppended.InnerException.Message)
        Assert.Equal(2, clsDbProduct.GetDataTable().Count)
    End Sub

    <Fact>
    Public Sub BarcodeFormatAndSubOperationSortsRefuseAnAppendedStatementWhileAColumnListSorts()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            ' Insert returns the new row's ID, which the row overload below uses.
            Dim intID = clsDbPosBarcodeFormats.Insert(scConnection, "01", "01PPPPPPWWWWWC")
            clsDbPosBarcodeFormats.Insert(scConnection, "02", "02PPPPPPWWWWWC")
            Assert.Equal({"02", "01"}, clsDbPosBarcodeFormats.GetDataTableSort("[PrefixMatch] DESC", scConnection).Select(Function(dr) dr.PrefixMatch).ToArray())
            Dim exTable = Assert.Throws(Of ApplicationException)(Function() clsDbPosBarcodeFormats.GetDataTableSort("PrefixMatch DELETE FROM PosBarcodeFormats", scConnection))
            Assert.Contains("Invalid ORDER BY", exTable.InnerException.Message)
            ' The overload that also takes an ID uses its own check, which reports "Invalid sort
            ' expression" instead.
            Dim exRow = Assert.Throws(Of ApplicationException)(Function() clsDbPosBarcodeFormats.GetDataTableSort("ID DELETE FROM PosBarcodeFormats", intID))
            Assert.Contains("Invalid sort expression", exRow.InnerException.Message)
            Assert.Equal(2, clsDbPosBarcodeFormats.GetDataTable(scConnection).Count)
            ' A valid sort with a parameter filter runs without an exception.
            clsDbSubOperation.FillSort(New clsDsSubOperation(), "fldSubOperationID DESC", scConnection, clsDbSubOperation.ParamfldOperatorCode(1))
            Dim exFill = Assert.Throws(Of ApplicationException)(Sub() clsDbSubOperation.FillSort(New clsDsSubOperation(), "fldSubOperationID DELETE FROM SubOperation", scConnection))
            ' FillSort refuses the appended statement with an "Invalid characters" message.
            Assert.Contains("Invalid characters", exFill.InnerException.Message)
        End Using
    End Sub

    <Fact>
    Public Sub LikeParametersMatchAnEscapedWildcardLiterally()
        TillDatabase.Create()
        InsertCustomer("C1", "50% Club")
        InsertCustomer("C2", "500 club")
        InsertCustomer("C3", "Club_5")
        ' The % in "50%" is matched literally, so "50% Club" is found but "500 club" is not.
        Assert.Equal({"50% Club"}, clsDbCustomer.GetDataTableLikeSort("[fldCustomerCode]", clsDbCustomer.LikeParamfldCustomerName("50%")).Select(Function(dr) dr.fldCustomerName).ToArray())
        ' "CLUB" finds all three names, so this comparison ignores case.
        Assert.Equal(3, clsDbCustomer.GetDataTableLikeSort("[fldCustomerCode]", clsDbCustomer.LikeParamfldCustomerName("CLUB")).Count)
        Assert.Equal(1, clsDbCustomer.GetDataTableLikeSort("[fldCustomerCode]", clsDbCustomer.LikeParamfldCustomerName("b_")).Count)
        ' If _ were a wildcard, "0_c" would match "0 c" inside "500 club". Getting zero rows shows
        ' the underscore is escaped, as "b_" matching only "Club_5" also shows.
        Assert.Equal(0, clsDbCustomer.GetDataTableLikeSort("[fldCustomerCode]", clsDbCustomer.LikeParamfldCustomerName("0_c")).Count)
    End Sub

    <Fact>
    Public Sub AShiftIsLookedUpInItsLoadedTableByItsOpeningTime()
        TillDatabase.Create()
        ' The opening time includes seconds and milliseconds. The lookup must find the shift by
        ' this full value in the table loaded from the database.
        Dim dtOpen As New Date(2024, 3, 5, 9, 30, 15, 250)
        Dim lngID = clsDbSalesShift.Insert(dtOpen, dtOpen.AddHours(8), False, "TILL1", "", False)
        Dim drShift = clsDbSalesShift.LookupDataRowFromTable(clsDbSalesShift.GetDataTable(), clsDbSalesShift.ParamfldSalesShiftOpenDate(dtOpen))
        Assert.Equal(lngID, drShift.fldSalesShiftID)
    End Sub

    <Fact>
    Public Sub NullColumnsReadAsTheCallersDefaults()
        Dim strConnection = TillDatabase.Create()
        Dim lngID = InsertCustomer("C1", "Zelda Brown")
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            ' LoadByID turns the NULL city into an empty string, and a set name is read as stored.
            Dim cCustomer = Customer.LoadByID(lngID, scConnection)
            Assert.Equal(String.Empty, cCustomer.City)
            Assert.Equal("Zelda Brown", cCustomer.Name)

            ' Saves one product with a NULL weight base and one with True.
            For Each bln In {CType(Nothing, Boolean?), True}
                Dim ppProduct As New DbPcsProduct() With {.fldProductCode = If(bln.HasValue, "P2", "P1"), .fldProductEANBarcode = If(bln.HasValue, 222, 111), .fldProductDescription = "Beef", .fldProductGeneralStatement = "", .fldProductActive = True, .fldProductWeightBase = bln}
                ppProduct.Save(scConnection)
            Next
        End Using
        ' The dictionary is keyed by barcode as a string. The NULL weight base reads as False.
        Dim dicWeightBased = clsDbProduct.GetProductWeightBasedDictionary()
        Assert.False(dicWeightBased("111"))
        Assert.True(dicWeightBased("222"))
    End Sub

    <Fact>
    Public Sub ConfigRowsFillTheTypedDataSetTable()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            DbPcsConfig.SetConfig("POSAlpha", "1", "first", scConnection)
            ' A description of Nothing is stored as NULL, which IsConfigDescriptionNull detects
            ' below.
            DbPcsConfig.SetConfig("POSBeta", "2", Nothing, scConnection)
        End Using
        ' Both keys contain "POS". The exact result below also shows that the fresh database holds
        ' no other POS keys at this point.
        Dim dsConfig = clsDbConfig.GetDataSetLikeSort("[fldConfigKey] DESC", clsDbConfig.LikeParamfldConfigKey("POS"))
        ' The data set carries the Config table alone.
        Assert.Equal(1, dsConfig.Tables.Count)
        Assert.Equal({"POSBeta", "POSAlpha"}, dsConfig.Config.Select(Function(dr) dr.fldConfigKey).ToArray())
        Assert.True(dsConfig.Config(0).IsConfigDescriptionNull())
        Assert.Equal("1", dsConfig.Config(1).fldConfigValue)
    End Sub

    <Fact>
    Public Sub SoldItemsAreTakenOffTheStockOfActiveProducts()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            For Each strCode In {"P1", "P2"}
                ' P1 is active and P2 inactive. Both start at level 10 and weight 25.5.
                Dim ppProduct As New DbPcsProduct() With {.fldProductCode = strCode, .fldProductEANBarcode = If(strCode = "P1", 111, 222), .fldProductDescription = "Beef", .fldProductGeneralStatement = "", .fldProductActive = strCode = "P1", .fldProductLevel = 10D, .fldProductLevelWeight = 25.5D}
                ppProduct.Save(scConnection)
            Next
            ' Only active products are in the barcode dictionary, so P2's barcode is absent.
            Dim dicBarcodes = DbPcsProduct.GetBarcodeToProductCodeDictionary(scConnection)
            Assert.Equal({"111"}, dicBarcodes.Keys.ToArray())

            ' P1 is hit twice, once through its barcode and once by code, while P2 is inactive. P1
            ' becomes level 10 - 2 - 1 = 7 and weight 25.5 - 3.2 - 0.05 = 22.25, and P2 keeps 10.
            DbPcsProduct.RemoveItemsFromStock(New List(Of DbPcsProduct.ItemStockRemovalEntry) From {
                New DbPcsProduct.ItemStockRemovalEntry(dicBarcodes("111"), 2, 3.2D),
                New DbPcsProduct.ItemStockRemovalEntry("P1", 1, 0.05D),
                New DbPcsProduct.ItemStockRemovalEntry("P2", 1, 1D)}, scConnection)
            Dim ppSold = DbPcsProduct.LoadByID("P1", scConnection)
            Assert.Equal({7D, 22.25D}, {ppSold.fldProductLevel.Value, ppSold.fldProductLevelWeight.Value})
            Assert.Equal(10D, DbPcsProduct.LoadByID("P2", scConnection).fldProductLevel.Value)
        End Using
    End Sub

    <Fact>
    Public Sub ABulkMergeInsideATransactionIsUndoneByRollback()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            Using stTransaction = scConnection.BeginTransaction()
                DbPcsOperator.Save(New List(Of DbPcsOperator) From {NewOperator(1, "Ann"), NewOperator(2, "Bob")}, scConnection, stTransaction)
                ' Reads through the same transaction see the uncommitted rows.
                Assert.Equal(2, DbPcsOperator.LoadAll(scConnection, stTransaction).Count)
                stTransaction.Rollback()
            End Using
            ' After rollback, neither operator remains.
            Assert.Empty(DbPcsOperator.LoadAll(scConnection))
            Using stTransaction = scConnection.BeginTransaction()
                DbPcsOperator.Save(New List(Of DbPcsOperator) From {NewOperator(3, "Cy")}, scConnection, stTransaction)
                stTransaction.Commit()
            End Using
        End Using
        ' A separate connection sees the committed row, so the commit really reached the database.
        Using scOther As New SqlConnection(strConnection)
            scOther.Open()
            Assert.Equal("Cy", DbPcsOperator.LoadAll(scOther).Single().fldOperatorName)
        End Using
    End Sub

    <Fact>
    Public Sub TwoBulkSavesAndADeleteRunInOneTransaction()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            Dim etFirst As New DbPcsEmailTemplate() With {.EmailTemplateID = Guid.NewGuid(), .EmailTemplateName = "Receipt", .EmailTemplateXslt = "", .EmailTemplateActive = True}
            Dim etSecond As New DbPcsEmailTemplate() With {.EmailTemplateID = Guid.NewGuid(), .EmailTemplateName = "Invoice", .EmailTemplateXslt = "", .EmailTemplateActive = True}
            Using stTransaction = scConnection.BeginTransaction()
                DbPcsEmailTemplate.Save(New List(Of DbPcsEmailTemplate) From {etFirst}, scConnection, stTransaction)
                DbPcsEmailTemplate.Save(New List(Of DbPcsEmailTemplate) From {etSecond}, scConnection, stTransaction)
                ' Both saves and the delete share one transaction, and Delete returns the number
                ' of rows removed.
                Assert.Equal(1, DbPcsEmailTemplate.Delete(New List(Of DbPcsEmailTemplate) From {etFirst}, scConnection, stTransaction))
                stTransaction.Commit()
            End Using
            ' After the commit only the second template remains.
            Assert.Equal({"Invoice"}, DbPcsEmailTemplate.LoadAll(scConnection).Select(Function(et) et.EmailTemplateName).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub NewPaymentTypesGetTheKeysTheServerGives()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            Dim pCash As New DbPcsPayment() With {.fldPaymentDescription = "Cash", .fldPaymentActive = True, .fldPaymentIncludeInTakings = True}
            ' Save on a new payment fills fldPaymentID from the server's identity.
            pCash.Save(scConnection)
            Assert.True(pCash.fldPaymentID > 0)

            Dim lstNew As New List(Of DbPcsPayment) From {
                New DbPcsPayment() With {.fldPaymentDescription = "Card", .fldPaymentActive = True},
                New DbPcsPayment() With {.fldPaymentDescription = "Voucher", .fldPaymentActive = False}}
            Assert.Equal(2, DbPcsPayment.Save(lstNew, scConnection).Inserted)
            ' The list save writes the identities back in list order, following straight after the
            ' first payment's ID.
            Assert.Equal({pCash.fldPaymentID + 1, pCash.fldPaymentID + 2}, lstNew.Select(Function(p) p.fldPaymentID).ToArray())
            Assert.Equal("Voucher", DbPcsPayment.LoadByID(lstNew(1).fldPaymentID, scConnection).fldPaymentDescription)
        End Using
    End Sub

    <Fact>
    Public Sub TenderedPaymentsOfASaleAreStoredWithSurchargeAndTotalled()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            For Each decAmount In {12.5D, 7.25D}
                Dim ptPayment As New DbPcsPosPaymentsTransaction() With {.TransactionGuid = Guid.NewGuid(), .TransactionSaleID = 42, .TransactionPaymentID = 1, .TransactionAmount = decAmount, .TransactionSurcharge = 0.15D, .TransactionGiftCardCode = "GC1"}
                ptPayment.Save(scConnection)
            Next
            Dim lstLoaded = DbPcsPosPaymentsTransaction.LoadBySaleID(42, scConnection)
            ' TransactionSurcharge is nullable, so its value is read with .Value.
            Assert.Equal({0.15D, 0.15D}, lstLoaded.Select(Function(pt) pt.TransactionSurcharge.Value).ToArray())
            ' The total is the amounts, 12.50 + 7.25 = 19.75; the surcharges are not added in.
            Assert.Equal(19.75D, DbPcsPosPaymentsTransaction.GetSaleTotal(42, scConnection))
        End Using
    End Sub

    <Fact>
    Public Sub SaleLinesAreLoadedWithTheirProductsTaxAndWithoutAProduct()
        Dim strConnection = TillDatabase.Create()
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            Call New DbPcsProduct() With {.fldProductCode = "P1", .fldProductEANBarcode = 111, .fldProductDescription = "Beef", .fldProductGeneralStatement = "", .fldProductActive = True, .fldProductTax = True}.Save(scConnection)
            For Each strPLU In {"P1", "GONE"}
                ' Both lines share barcode text, but only PLU P1 has a product row; GONE has none.
                Call New DbPcsSaleProduct With {.fldSaleID = 5, .fldSaleProductID = If(strPLU = "P1", 1, 2), .fldSaleProductCode = "111", .ProductPLU = strPLU, .fldSaleProductDescription = "Beef", .fldSaleProductQuantity = 1, .fldSaleProductPrice = 10D}.Save(scConnection)
            Next
            Dim lstItems = DbCustSaleItem.LoadBySaleID(5, scConnection)
            ' The line without a product is still loaded, with tax False and barcode Nothing. The
            ' order follows the line IDs.
            Assert.Equal({True, False}, lstItems.Select(Function(si) si.fldProductTax).ToArray())
            Assert.Equal({"111", Nothing}, lstItems.Select(Function(si) si.fldProductEANBarcode).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub OneOperatorsLastSeenIsUpdatedWhileAnotherIsLoggedIn()
        TillDatabase.Create()
        Dim dtBefore As New Date(2024, 3, 1, 9, 0, 0), dtAfter As New Date(2024, 3, 1, 9, 5, 0)
        ' Two operators are logged in on different registers with the same last-seen time.
        clsDbOperatorLoggedIn.Insert(1, "TILL1", dtBefore)
        clsDbOperatorLoggedIn.Insert(2, "TILL2", dtBefore)
        ' The update matches operator 1 on TILL1 only, so operator 2 keeps the earlier time.
        clsDbOperatorLoggedIn.Update(1, "TILL1", dtAfter)
        Dim dtLoggedIn = clsDbOperatorLoggedIn.GetDataTableSort("[OperatorCode]")
        Assert.Equal({"TILL1", "TILL2"}, dtLoggedIn.Select(Function(dr) dr.Register).ToArray())
        Assert.Equal({dtAfter, dtBefore}, dtLoggedIn.Select(Function(dr) dr.LastSeenUTC).ToArray())
    End Sub

    <Fact>
    Public Sub ASalesPaymentsTotalIsZeroWithoutPaymentsAndItsShiftsChangeCountsCompletedCashSales()
        Dim strConnection = TillDatabase.Create()
        ' A sale with no payments totals 0 instead of Nothing.
        Assert.Equal(0D, clsDbSalesPayments.GetTotal(99))
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            ' A completed sale on shift 5, with money received of 20.
            Dim slSale As New DbPcsSale() With {.fldSaleDateTime = Date.Now, .fldCustomerID = 1, .fldSaleMoneyReceived = 20D, .fldSalesShiftID = 5, .fldSaleComplete = True}
            slSale.Save(scConnection)
            clsDbSalesPayments.Insert(scConnection, slSale.fldSaleID, 2, 20D)
            ' A tendered payment of 17.42 with the same payment type 2 as the sales payment.
            Call New DbPcsPosPaymentsTransaction() With {.TransactionGuid = Guid.NewGuid(), .TransactionSaleID = slSale.fldSaleID, .TransactionPaymentID = 2, .TransactionAmount = 17.42D}.Save(scConnection)
        End Using
        ' The change total is asked for shift 5 and payment type 2.
        Assert.Equal(2.6D, clsDbSalesPayments.GetChangeTotalForShift(5, 2))
    End Sub
End Class
