Imports System.ComponentModel

''' <summary>
''' Brings the Pcs database and, when configured, the Sms database up to the running application's
''' version, then runs data migrations for the versions in between.
''' </summary>
Module modDatabaseUpgrade
    Private Class ReceiptFormat
        Public Name As String
        Public Xslt As String
        Public Changed As Boolean
    End Class

    ''' <summary>
    ''' Checks if the database version is up to date with the current application version.
    ''' Database upgrade is needed if the database version is lower than the application version.
    ''' </summary>
    ''' <returns>True if database upgrade is needed, false if database is current.</returns>
    Public Function CheckDatabaseUpgradeNeeded(strPcsConnectionString As String) As Boolean

        ' Any rise in the application version marks a database as outdated, even if the release
        ' changed no schema.
        Dim vNewVersion As Version = GetNewDatabaseVersion()

        Dim vPcsOldVersion As Version
        Dim strSmsConnectionString As String
        Using scPcsConnection As New SqlClient.SqlConnection(strPcsConnectionString)
            scPcsConnection.Open()
            vPcsOldVersion = GetPcsCurrentDatabaseVersion(scPcsConnection)
            ' The Sms connection string is stored as configuration inside the Pcs database.
            ' Nothing means there is no Sms database to check.
            strSmsConnectionString = GetSmsConnectionStringFromPcs(scPcsConnection)
            scPcsConnection.Close()
        End Using

        ' If pcs database version is less than current, return true
        If vPcsOldVersion < vNewVersion Then
            Return True
        End If

        ' If no stock system database, return false
        If strSmsConnectionString Is Nothing Then
            Return False
        End If

        ' Get stock system database version
        Dim vSmsOldVersion As Version
        Using scSmsConnection As New SqlClient.SqlConnection(strSmsConnectionString)
            scSmsConnection.Open()
            vSmsOldVersion = GetSmsCurrentDatabaseVersion(scSmsConnection)
            scSmsConnection.Close()
        End Using

        ' If the stock system database version is less than current, return true, else return false
        Return vSmsOldVersion < vNewVersion

    End Function

    ''' <summary>
    ''' Checks if this version of the software requires a database upgrade.
    ''' If it does, asks the user if they want to do it.
    ''' If they agree, upgrade requests are sent.
    ''' </summary>
    ''' <param name="strPcsConnectionString">Connection string to the Pcs database.</param>
    ''' <returns>
    ''' true if no database update was required or user agreed to upgrade database and it succeeded.
    ''' false if database upgrade is required either because user didn't want to upgrade or upgrade failed.
    ''' </returns>
    Public Function CheckAndUpgradeDatabase(strPcsConnectionString As String) As Boolean
        Dim vPcsOldVersion As Version
        Dim vSmsOldVersion As New Version(0, 0, 0, 0)
        Dim vNewVersion As Version = GetNewDatabaseVersion()

        ' Get the pcs database version
        Dim strSmsConnectionString As String
        Dim boolPcsUpgradeNeeded As Boolean
        Using scPcsConnection As New SqlClient.SqlConnection(strPcsConnectionString)
            scPcsConnection.Open()

            vPcsOldVersion = GetPcsCurrentDatabaseVersion(scPcsConnection)
            strSmsConnectionString = GetSmsConnectionStringFromPcs(scPcsConnection)
            boolPcsUpgradeNeeded = vPcsOldVersion < vNewVersion

            scPcsConnection.Close()
        End Using

        ' Get the sms database version
        Dim boolSmsUpgradeNeeded As Boolean
        If strSmsConnectionString IsNot Nothing Then
            Using scSmsConnection As New SqlClient.SqlConnection(strSmsConnectionString)
                scSmsConnection.Open()

                vSmsOldVersion = GetSmsCurrentDatabaseVersion(scSmsConnection)

                scSmsConnection.Close()
            End Using
            boolSmsUpgradeNeeded = vSmsOldVersion < vNewVersion
        End If

        ' Runs on every start, whether or not an upgrade is needed, and before the user is asked.
        ' Version compares an undefined revision as lower than 0, so a stored 2023.7.1001.0 is
        ' greater than this three-part version and is not included. A non-zero value is left as
        ' the user set it.
        If vPcsOldVersion <= New Version(2023, 7, 1001) Then
            If Settings.ExtraLinesBeforeReceiptCut = 0 Then
                Settings.ExtraLinesBeforeReceiptCut = 3
                Settings.SaveSettings()
            End If
        End If

        ' Check if database update is required
        If boolPcsUpgradeNeeded Or boolSmsUpgradeNeeded Then
            Dim lstPcsChangeLog As List(Of String)
            Dim lstSmsChangeLog As List(Of String)
            Using frmDatabaseUpgrade As New frmDatabaseUpgrade
                frmDatabaseUpgrade.PCSConnectionString = If(boolPcsUpgradeNeeded, strPcsConnectionString, Nothing)
                frmDatabaseUpgrade.SMSConnectionString = If(boolSmsUpgradeNeeded, strSmsConnectionString, Nothing)

                ' Declining returns before anything is written. Both stored versions stay old, so
                ' the prompt appears again next start.
                If Not frmDatabaseUpgrade.ShowDialog = DialogResult.OK Then
                    Return False
                End If

                lstPcsChangeLog = frmDatabaseUpgrade.PCSChangeLog
                lstSmsChangeLog = frmDatabaseUpgrade.SMSChangeLog
            End Using

            If boolPcsUpgradeNeeded Then
                Using scPcsConnection As New SqlClient.SqlConnection(strPcsConnectionString)
                    scPcsConnection.Open()

                    ' Data is migrated before the new version is stamped. If a migration throws,
                    ' the old version remains and the upgrade is attempted again next start.
                    PcsPerformDataUpgrade(strPcsConnectionString, lstPcsChangeLog, vPcsOldVersion, vNewVersion)
                    SetPcsCurrentDatabaseVersion(vNewVersion, scPcsConnection)

                    scPcsConnection.Close()
                End Using
            End If
            If boolSmsUpgradeNeeded Then
                Using scSmsConnection As New SqlClient.SqlConnection(strSmsConnectionString)
                    scSmsConnection.Open()

                    SmsPerformDataUpgrade(strSmsConnectionString, lstSmsChangeLog, vSmsOldVersion, vNewVersion)
                    SetSmsCurrentDatabaseVersion(vNewVersion, scSmsConnection)

                    scSmsConnection.Close()
                End Using
            End If
        End If

        Return True
    End Function


    Private Function GetSmsConnectionStringFromPcs(
                                scPcsConnection As SqlClient.SqlConnection,
                                Optional stPcsTransaction As SqlClient.SqlTransaction = Nothing) As String

        Return DbPcsConfig.GetConfig("SQLConnectionSMS", scPcsConnection, stPcsTransaction)

    End Function

    ''' <summary>
    ''' Gets the database version from the Pcs database.
    ''' </summary>
    ''' <param name="scPcsConnection">The connection to the Pcs database.</param>
    ''' <param name="stPcsTransaction">The transaction (if managing the transaction)</param>
    ''' <returns>The version of the database stored in the Pcs database.</returns>
    Private Function GetPcsCurrentDatabaseVersion(
                                scPcsConnection As SqlClient.SqlConnection,
                                Optional stPcsTransaction As SqlClient.SqlTransaction = Nothing) As Version

        Dim strDatabaseVersion As String = DbPcsConfig.GetConfig("POSDatabaseVersion", scPcsConnection, stPcsTransaction)
        If strDatabaseVersion Is Nothing Then
            Return New Version(0, 0, 0, 0)
        Else
            Return New Version(strDatabaseVersion)
        End If

    End Function

    ''' <summary>
    ''' Gets the database version from the Sms database.
    ''' </summary>
    ''' <param name="scSmsConnection">The connection to the Sms database.</param>
    ''' <param name="stSmsTransaction">The transaction (if managing the transaction)</param>
    ''' <returns>The version of the database stored in the Sms database.</returns>
    Private Function GetSmsCurrentDatabaseVersion(
                                scSmsConnection As SqlClient.SqlConnection,
                                Optional stSmsTransaction As SqlClient.SqlTransaction = Nothing) As Version

        Dim strDatabaseVersion As String = DbSmsConfig.GetConfig("POSDatabaseVersion", scSmsConnection, stSmsTransaction)
        If strDatabaseVersion Is Nothing Then
            Return New Version(0, 0, 0, 0)
        Else
            Return New Version(strDatabaseVersion)
        End If

    End Function

    ''' <summary>
    ''' Sets the database version in the Pcs database.
    ''' </summary>
    ''' <param name="vVersion">The version number (use GetNewDatabaseVersion() to get the current version)</param>
    ''' <param name="scPcsConnection">The connection to the Pcs database.</param>
    ''' <param name="stPcsTransaction">The transaction (if managing the transaction)</param>
    Private Sub SetPcsCurrentDatabaseVersion(
                                vVersion As Version,
                                scPcsConnection As SqlClient.SqlConnection,
                                Optional stPcsTransaction As SqlClient.SqlTransaction = Nothing)

        DbPcsConfig.SetConfig("POSDatabaseVersion", vVersion.ToString, "Database schema version for POS", scPcsConnection, stPcsTransaction)

    End Sub

    ''' <summary>
    ''' Sets the database version in the Sms database.
    ''' </summary>
    ''' <param name="vVersion">The version number (use GetNewDatabaseVersion() to get the current version)</param>
    ''' <param name="scSmsConnection">The connection to the Sms database.</param>
    ''' <param name="stSmsTransaction">The transaction (if managing the transaction)</param>
    Private Sub SetSmsCurrentDatabaseVersion(
                                vVersion As Version,
                                scSmsConnection As SqlClient.SqlConnection,
                                Optional stSmsTransaction As SqlClient.SqlTransaction = Nothing)

        DbSmsConfig.SetConfig("POSDatabaseVersion", vVersion.ToString, scSmsConnection, stSmsTransaction)

    End Sub

    ''' <summary>
    ''' Gets the current version of this application
    ''' </summary>
    ''' <returns>The version of the current application.</returns>
    Private Function GetNewDatabaseVersion() As Version

        ' The entry assembly's version is the target version for both databases.
        Return System.Reflection.Assembly.GetEntryAssembly().GetName.Version

    End Function

    ''' <summary>
    '''  Updates existing data to the format of the new database version.
    '''  This is executed on every version of the database, and will check the version and only
    '''  update if required.
    ''' </summary>
    ''' <param name="strPcsConnectionString">The connection string to the Pcs database.</param>
    Private Sub PcsPerformDataUpgrade(strPcsConnectionString As String, lstPcsChangeLog As List(Of String), vOldPcsVersion As Version, vNewVersion As Version)
        ' PcsPerformDataUpgrade must be called for the oldest version to the newest version
        ' For example, if 3 database versions happened (re-number and default IP address, add config section, add some modifiers)
        ' then do the re-numbering, followed by the config section addition, followed by the modifiers additions.
        ' Note however some code may check for a version that is older than the next database version, for example, for the
        ' second change, the code may check for if version is 1 or less and apply the change accordingly.

        Using scConnection As New SqlClient.SqlConnection(strPcsConnectionString)
            scConnection.Open()

            ' Change-log steps run only when the upgrade dialog reported that entry. The
            ' version-gated steps run only when their version lies between the old and new
            ' versions.
            If lstPcsChangeLog.Contains("POSTILLCOUNTDENOMINATIONS") Then
                PcsAddPosTillCountDenominations(scConnection)
            End If

            ' The order of the steps matters. Till denominations are added before coin weights are
            ' filled, so denominations created in the same upgrade also get weights.
            If TestDatabaseVersion(New Version(2, 9, 1, 0), vOldPcsVersion, vNewVersion) Then
                PcsCopySaleReceiptTemplate(scConnection)
            End If

            If TestDatabaseVersion(New Version(2, 11, 27, 0), vOldPcsVersion, vNewVersion) Then
                PcsUploadLoyaltyAppFiles(scConnection)
            End If

            If TestDatabaseVersion(New Version(2, 11, 33, 0), vOldPcsVersion, vNewVersion) Then
                PcsAdjustPriceBreakAccuracy(scConnection)
            End If

            If TestDatabaseVersion(New Version(2, 11, 38, 0), vOldPcsVersion, vNewVersion) Then
                PcsChangeReceiptFormatSubtotal(scConnection)
            End If

            If lstPcsChangeLog.Contains("OPERATOR.OPERATORTIMEOUT") Then
                PcsPopulateOperatorTimeout(scConnection)
            End If

            If lstPcsChangeLog.Contains("POSHOTCASHIERS") Then
                PcsPopulateHotCashiers(scConnection)
            End If

            If lstPcsChangeLog.Contains("POSTILLCOUNTDENOMINATIONS.COINWEIGHT") Then
                PcsPopulateCoinDenominationWeights(scConnection)
            End If

            scConnection.Close()
        End Using

    End Sub

    ''' <summary>
    '''  Updates existing data to the format of the new database version.
    '''  This is executed on every version of the database, and will check the version and only
    '''  update if required.
    ''' </summary>
    ''' <param name="strSmsConnectionString">The connection string to the Stock Manager System database.</param>
    Private Sub SmsPerformDataUpgrade(strSmsConnectionString As String, lstSmsChangeLog As List(Of String), vOldSmsVersion As Version, vNewVersion As Version)
        ' SmsPerformDataUpgrade must be called for the oldest version to the newest version
        ' For example, if 3 database versions happened (re-number and default IP address, add config section, add some modifiers)
        ' then do the re-numbering, followed by the config section addition, followed by the modifiers additions.
        ' Note however some code may check for a version that is older than the next database version, for example, for the
        ' second change, the code may check for if version is 1 or less and apply the change accordingly.

    End Sub

    Private Function TestDatabaseVersion(vTestVersion As Version, vOldVersion As Version, vNewVersion As Version) As Boolean
        Return vOldVersion < vTestVersion AndAlso vNewVersion >= vTestVersion
    End Function

    ''' <summary>
    ''' Seeds the default till count denominations in display order, largest note first.
    ''' </summary>
    Private Sub PcsAddPosTillCountDenominations(scConnection As SqlClient.SqlConnection)
        DbPcsPosTillCountDenomination.Save(
            New List(Of DbPcsPosTillCountDenomination) From {
                New DbPcsPosTillCountDenomination With {
                    .Name = "$100 Notes",
                    .Value = 100,
                    .SortIndex = 1},
                New DbPcsPosTillCountDenomination With {
                    .Name = "$50 Notes",
                    .Value = 50,
                    .SortIndex = 2},
                New DbPcsPosTillCountDenomination With {
                    .Name = "$20 Notes",
                    .Value = 20,
                    .SortIndex = 3},
                New DbPcsPosTillCountDenomination With {
                    .Name = "$10 Notes",
                    .Value = 10,
                    .SortIndex = 4},
                New DbPcsPosTillCountDenomination With {
                    .Name = "$5 Notes",
                    .Value = 5,
                    .SortIndex = 5},
                New DbPcsPosTillCountDenomination With {
                    .Name = "$2 Coins",
                    .Value = 2,
                    .SortIndex = 6},
                New DbPcsPosTillCountDenomination With {
                    .Name = "$1 Coins",
                    .Value = 1,
                    .SortIndex = 7},
                New DbPcsPosTillCountDenomination With {
                    .Name = "50¢ Coins",
                    .Value = 0.5D,
                    .SortIndex = 8},
                New DbPcsPosTillCountDenomination With {
                    .Name = "20¢ Coins",
                    .Value = 0.2D,
                    .SortIndex = 9},
                New DbPcsPosTillCountDenomination With {
                    .Name = "10¢ Coins",
                    .Value = 0.1D,
                    .SortIndex = 10},
                New DbPcsPosTillCountDenomination With {
                    .Name = "5¢ Coins",
                    .Value = 0.05D,
                    .SortIndex = 11}},
            scConnection,
            Nothing
        )
    End Sub

    ''' <summary>
    ''' Any error is swallowed, so a failure here does not stop later steps or the version stamp.
    ''' Copies are made only when their names are missing, so running again adds nothing.
    ''' </summary>
    Private Sub PcsCopySaleReceiptTemplate(scConnection As SqlClient.SqlConnection)
        Try
            If Not DbPcsPosReceipt.DoesSaleReceiptTemplateExist("Sale Receipt", scConnection) Then
                Exit Sub
            End If

            ' Both new templates start from the Sale Receipt XSLT and its options, and each is
            ' placed after the existing receipts in sort order.
            Dim strXslt As String = DbPcsPosReceipt.GetReceiptXslt("Sale Receipt", scConnection)
            If strXslt Is Nothing Then
                Exit Sub
            End If

            Dim intSortOrder As Integer

            If Not DbPcsPosReceipt.DoesSaleReceiptTemplateExist("Sale Receipt 2", scConnection) Then
                intSortOrder = DbPcsPosReceipt.GetNextReceiptSortOrder(scConnection)
                Dim dbReceipt As New DbPcsPosReceipt With {
                    .ReceiptName = "Sale Receipt 2",
                    .ReceiptSortOrder = intSortOrder,
                    .ReceiptXslt = strXslt
                }
                dbReceipt.Save(scConnection, Nothing)
                DbPcsPosReceiptOption.CopyReceiptOptions("Sale Receipt", "Sale Receipt 2", scConnection, Nothing)
            End If

            If Not DbPcsPosReceipt.DoesSaleReceiptTemplateExist("Serial Receipt", scConnection) Then
                intSortOrder = DbPcsPosReceipt.GetNextReceiptSortOrder(scConnection)
                Dim dbReceipt As New DbPcsPosReceipt With {
                    .ReceiptName = "Serial Receipt",
                    .ReceiptSortOrder = intSortOrder,
                    .ReceiptXslt = strXslt
                }
                dbReceipt.Save(scConnection, Nothing)
                DbPcsPosReceiptOption.CopyReceiptOptions("Sale Receipt", "Serial Receipt", scConnection, Nothing)
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds only the files whose exact names are missing, taking each from an embedded resource.
    ''' Files already stored are left unchanged.
    ''' </summary>
    Private Sub PcsUploadLoyaltyAppFiles(scConnection As SqlClient.SqlConnection)
        Dim db_lstUploadFileNames As New List(Of String)
        Dim bl_lstLoyaltyAppFiles As BindingList(Of LoyaltyAppFile) = LoyaltyAppFile.Load(scConnection)
        Dim lo_lstLoyaltyAppFilesFileNames As List(Of String) = (From i As LoyaltyAppFile In bl_lstLoyaltyAppFiles Select i.FileName).ToList

        ' Logo of whatever the store is branded as
        If Not lo_lstLoyaltyAppFilesFileNames.Contains("LogoBlack560.png") Then
            bl_lstLoyaltyAppFiles.Add(New LoyaltyAppFile("LogoBlack560.png", _
                                            LoadFileResource("LogoBlack560.png")))
        End If

        ' Logo and background of email
        If Not lo_lstLoyaltyAppFilesFileNames.Contains("StoreLogosWhite.png") Then
            bl_lstLoyaltyAppFiles.Add(New LoyaltyAppFile("StoreLogosWhite.png", _
                                            LoadFileResource("StoreLogosWhite.png")))
        End If

        ' Definition for Earn vouchers (each customer gets one)
        If Not lo_lstLoyaltyAppFilesFileNames.Contains("VoucherEarn.xml") Then
            bl_lstLoyaltyAppFiles.Add(New LoyaltyAppFile("VoucherEarn.xml", _
                                            LoadFileResource("VoucherEarn.xml")))
        End If

        ' Definition for Earn vouchers in an email
        If Not lo_lstLoyaltyAppFilesFileNames.Contains("VoucherEarnEmbedded.xml") Then
            bl_lstLoyaltyAppFiles.Add(New LoyaltyAppFile("VoucherEarnEmbedded.xml", _
                                            LoadFileResource("VoucherEarnEmbedded.xml")))
        End If

        ' Definition for Spend vouchers (one issued per sale)
        If Not lo_lstLoyaltyAppFilesFileNames.Contains("VoucherSpend.xml") Then
            bl_lstLoyaltyAppFiles.Add(New LoyaltyAppFile("VoucherSpend.xml", _
                                            LoadFileResource("VoucherSpend.xml")))
        End If

        LoyaltyAppFile.Save(scConnection, bl_lstLoyaltyAppFiles)
    End Sub

    ''' <summary>
    ''' Widens the price to four decimal places, for example 1.2345. DECIMAL(10,4) holds at most
    ''' 999999.9999, so a larger stored value makes the ALTER fail.
    ''' </summary>
    Private Sub PcsAdjustPriceBreakAccuracy(scConnection As SqlClient.SqlConnection)
        Const strSql As String = "ALTER TABLE [PosPriceBreakQuantity] " & _
                                 "ALTER COLUMN [PriceEachIncGst] DECIMAL(10,4);"

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub PcsChangeReceiptFormatSubtotal(scConnection As SqlClient.SqlConnection)
        Dim lstReceipts As New List(Of ReceiptFormat)
        Dim blnChanged As Boolean
        ' All receipts are read into memory and the reader is closed before any UPDATE runs.
        ' Without MARS, a SqlConnection cannot run another command while a reader is open on it.
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptXslt] FROM [PosReceipts]"

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            Using drReceipts As SqlClient.SqlDataReader = scCommand.ExecuteReader
                Try
                    While drReceipts.Read
                        ' CStr throws on a NULL ReceiptName or ReceiptXslt.
                        lstReceipts.Add(New ReceiptFormat With {
                            .Name = CStr(drReceipts(0)),
                            .Xslt = CStr(drReceipts(1))
                        })
                    End While
                Finally
                    drReceipts.Close()
                End Try
            End Using
        End Using

        For Each r As ReceiptFormat In lstReceipts
            ' The match is on exact text. A differently spaced expression is left as it is.
            If r.Xslt.Contains("text:FormatCurrency(/docket/saletotal/subtotal + /docket/saletotal/tax)") Then
                r.Xslt = r.Xslt.Replace( _
                    "text:FormatCurrency(/docket/saletotal/subtotal + /docket/saletotal/tax)", _
                    "text:FormatCurrency(/docket/saletotal/subtotal)" _
                )
                r.Changed = True
                blnChanged = True
            End If
        Next

        ' Once any receipt matched, every loaded receipt is written back, each keyed by its name.
        If blnChanged Then
            strSql = "UPDATE [PosReceipts] SET [ReceiptXslt] = @ReceiptXslt " & _
                "WHERE [ReceiptName] = @ReceiptName"

            Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar)
                scCommand.Parameters.Add("@ReceiptXslt", SqlDbType.Text)

                For Each r As ReceiptFormat In lstReceipts
                    scCommand.Parameters("@ReceiptName").Value = r.Name
                    scCommand.Parameters("@ReceiptXslt").Value = r.Xslt
                    scCommand.ExecuteNonQuery()
                Next
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Copies the stored minute count into the TimeSpan field, so 15 becomes 00:15:00. Operators
    ''' with no minute value keep their current timeout.
    ''' </summary>
    Private Sub PcsPopulateOperatorTimeout(scConnection As SqlClient.SqlConnection)
        Dim lstOperators As List(Of DbPcsOperator)

        ' Load all operators
        lstOperators = DbPcsOperator.LoadAll(scConnection, Nothing)

        ' Convert operators timeout to TimeSpan
        For Each dbOperator As DbPcsOperator In lstOperators
            If dbOperator.fldOperatorTimeoutMinutes.HasValue Then
                dbOperator.OperatorTimeout = TimeSpan.FromMinutes(dbOperator.fldOperatorTimeoutMinutes.Value)
            End If
        Next

        ' Save Operators
        DbPcsOperator.Save(lstOperators, scConnection, Nothing)
    End Sub

    Private Sub PcsPopulateHotCashiers(scConnection As SqlClient.SqlConnection)
        Dim lstConfigOperatorCodes As New List(Of Integer)
        Dim lstOperators As List(Of DbPcsOperator)
        Dim lokOperatorByCode As Lookup(Of Short, DbPcsOperator)
        Dim intOperatorCode As Integer
        Dim dbOperator As DbPcsOperator
        Dim intSortOrder As Integer
        Dim lstHotCashiers As New List(Of DbPcsPosHotCashier)

        ' Load all operators (to convert from code to id)
        lstOperators = DbPcsOperator.LoadAll(scConnection, Nothing)

        ' Convert operator list to lookup of codes
        lokOperatorByCode = lstOperators.ToLookup(Function(o) o.fldOperatorCode)

        ' Get configuration entries for current hot cashiers
        For Each dbConfig In DbPcsConfig.GetConfigLikeSort("DefaultCounterServiceOperator%", "fldConfigValue", scConnection, Nothing)
            ' Config values that are not integers are skipped.
            If Integer.TryParse(dbConfig.fldConfigValue, intOperatorCode) Then
                lstConfigOperatorCodes.Add(intOperatorCode)
            End If
        Next

        ' Convert to list of DbPcsPosHotCashier
        For Each intOperatorCode In lstConfigOperatorCodes
            ' The Integer code is narrowed to Short for the lookup, so a value outside -32768 to
            ' 32767 throws OverflowException. A code with no operator gives an empty group, and
            ' FirstOrDefault returns Nothing.
            dbOperator = lokOperatorByCode(intOperatorCode).FirstOrDefault
            If dbOperator IsNot Nothing Then
                lstHotCashiers.Add(New DbPcsPosHotCashier With {
                    .OperatorCode = dbOperator.fldOperatorCode,
                    .HotCashierSortOrder = intSortOrder
                })
                ' Increments only when a cashier is added, so sort orders stay 0, 1, 2 and so on
                ' even when codes are skipped. Repeated codes become separate entries.
                intSortOrder += 1
            End If
        Next

        ' Save current cashiers
        DbPcsPosHotCashier.Sync(lstHotCashiers, scConnection, Nothing)
    End Sub

    ''' <summary>
    ''' Fills only denominations that have no weight yet, so existing weights are kept. Values not
    ''' listed in the Select Case, such as notes, stay empty.
    ''' </summary>
    Private Sub PcsPopulateCoinDenominationWeights(scConnection As SqlClient.SqlConnection)
        Dim lstCoinDenominations As List(Of DbPcsPosTillCountDenomination)

        ' Load all currently defined coin denominations
        lstCoinDenominations = DbPcsPosTillCountDenomination.LoadAll(scConnection, Nothing)

        ' Update each coin denomination, but only those with no weight saved
        For Each dbDenom As DbPcsPosTillCountDenomination In lstCoinDenominations
            If Not dbDenom.CoinWeight.HasValue Then
                ' Determine denomination coin weight
                Select Case dbDenom.Value
                    Case 2 : dbDenom.CoinWeight = 0.0066@
                    Case 1 : dbDenom.CoinWeight = 0.009@
                    Case 0.5@ : dbDenom.CoinWeight = 0.0155@
                    Case 0.2@ : dbDenom.CoinWeight = 0.0113@
                    Case 0.1@ : dbDenom.CoinWeight = 0.00565@
                    Case 0.05@ : dbDenom.CoinWeight = 0.00283@
                    Case 0.02@ : dbDenom.CoinWeight = 0.0052@
                    Case 0.01@ : dbDenom.CoinWeight = 0.0026@
                End Select
            End If
        Next

        ' Update coin denominations
        DbPcsPosTillCountDenomination.Save(lstCoinDenominations, scConnection, Nothing)
    End Sub

    ''' <summary>
    ''' The resource is found in this module's namespace by exact name. GetManifestResourceStream
    ''' returns Nothing for an unknown name, and the Read call then fails.
    ''' </summary>
    Private Function LoadFileResource(strName As String) As Byte()
        Dim bytBuffer(1023) As Byte
        Dim intRead As Integer
        Using msOut As New IO.MemoryStream
            Using stmIn As IO.Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(GetType(modDatabaseUpgrade), strName)
                Do
                    intRead = stmIn.Read(bytBuffer, 0, bytBuffer.Length)
                    msOut.Write(bytBuffer, 0, intRead)
                Loop While intRead <> 0
            End Using
            Return msOut.ToArray
        End Using
    End Function

End Module
