' Reads rows of the PRODUCT table through SqlClient, always selecting one fixed column list and
' narrowing it only by equality or LIKE conditions built from the names of the SqlParameter
' objects passed in. GetRecord and GetRecordLike run on a connection and transaction the caller
' supplies and return a new clsDsPRODUCT. The Fill and FillSort overloads open their own
' connection from g_strConnectionString and load into a DataSet the caller owns. Each parameter
' name, without its '@', must be a column name. Failures are traced and rethrown wrapped in an
' ApplicationException, except thread aborts, which pass through unwrapped.
#Region " Imports "

Imports Microsoft.VisualBasic.Strings

#End Region

Partial Public NotInheritable Class clsDbPRODUCT

#Region " GetRecord Methods "
    ''' <summary>
    ''' Returns a new clsDsPRODUCT holding the PRODUCT rows that match every parameter exactly, and
    ''' the whole table when no parameters are given. It runs on the caller's connection and
    ''' transaction rather than opening its own, so it sees changes made earlier inside that
    ''' transaction. When the connection has a pending local transaction, SqlClient requires that
    ''' same transaction to be passed here, or the fill fails.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDsPRODUCT
        ' The TraceObject is disposed when the method leaves, by return or by exception, and its
        ' Exception method records each failure before it is rethrown.
        Using Trace As New modPerformance.TraceObject()
            ' Anything thrown inside this block, including the name check below, reaches the
            ' generic Catch and is wrapped, so callers receive an ApplicationException whose
            ' InnerException holds the first cause.
            Try
                'Build query command string
                Dim strCommand As String
                Dim spParam As SqlClient.SqlParameter
                Dim aList As New List(Of String)

                ' The column list is identical in every method of this file, so adding or removing
                ' a column means changing each copy; the adapter maps result columns to the
                ' DataSet's PRODUCT table by name.
                strCommand = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                'Add parameters
                For Each spParam In aspParams
                    ' The '@' prefix is needed because the name does double duty: stripped, it
                    ' names the column, and as given, it is the placeholder SqlClient binds.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim removes '@' from both ends, so '@fldSpecieCode' gives '[fldSpecieCode]
                    ' = @fldSpecieCode'. Only names are spliced into the SQL, and the values
                    ' travel as bound parameters. A parameter whose Value is DBNull compares with
                    ' '=' too, which matches no rows under SQL Server's default ANSI null
                    ' handling.
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Conditions are joined with AND, so all must hold: for @fldProductCode and
                ' @fldSpecieCode the query ends ' WHERE [fldProductCode] = @fldProductCode AND
                ' [fldSpecieCode] = @fldSpecieCode'. An empty ParamArray adds no WHERE clause and
                ' selects every row.
                If aList.Count > 0 Then strCommand &= " WHERE " & Join(aList.ToArray, " AND ")

                ' The command is enlisted in the caller's transaction; stTransaction may be
                ' Nothing when the connection has no transaction open.
                Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
                    ' The timeout is five seconds, and a slower query raises a SqlException that
                    ' the Catch below wraps.
                    scCommand.CommandTimeout = 5
                    ' The caller's own parameter objects are attached to this command. A
                    ' SqlParameter can belong to only one SqlParameterCollection, so callers need
                    ' fresh parameter objects for each call.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPRODUCT
                        ' Fill opens the connection itself if it is closed and closes it again
                        ' afterwards. An already open connection, as a transaction requires, is
                        ' left open.
                        sdAdapter.Fill(dsDataSet, "PRODUCT")
                        ' Returning inside the Using blocks still disposes the adapter and
                        ' command, while the returned dataset is not disposed and belongs to the
                        ' caller.
                        Return dsDataSet
                    End Using
                End Using
            Catch tex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as is rather than wrapped, so callers and
                ' the runtime still see the abort itself.
                Trace.Exception(tex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' The message names the method and table and appends the original message, and the
                ' original exception is kept as InnerException with its stack trace.
                Throw New System.ApplicationException("clsDbPRODUCT.GetRecord: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like GetRecord, except that string-valued parameters are compared with LIKE, so
    ''' pattern characters the caller puts in the value take effect. Non-string values, including
    ''' DBNull and Nothing, keep exact equality. The result is a new clsDsPRODUCT loaded on the
    ''' caller's connection and transaction.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDsPRODUCT
        Using Trace As New modPerformance.TraceObject()
            Try
                'Build query command string
                Dim strCommand As String
                Dim spParam As SqlClient.SqlParameter
                Dim aList As New List(Of String)

                strCommand = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                'Add parameters
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The choice follows the runtime type of Value, not the parameter's SqlDbType:
                    ' @fldProductDescription with Value 'BEEF%' gives '[fldProductDescription]
                    ' LIKE @fldProductDescription' and matches every description starting with
                    ' BEEF, while @fldProductActive with Value True gives '= @fldProductActive'.
                    ' In a plain string, '%', '_' and '[' are still read as pattern characters.
                    If TypeOf spParam.Value Is String Then
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' String and non-string conditions can be mixed in one call; all of them are
                ' joined with AND.
                If aList.Count > 0 Then strCommand &= " WHERE " & Join(aList.ToArray, " AND ")

                Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' The bound values are used exactly as the caller set them; no wildcards are
                    ' added, so a match anywhere in the text needs a value such as '%text%' from
                    ' the caller.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsPRODUCT
                        ' The rows go into a newly created dataset, so nothing loaded earlier is
                        ' mixed with these results.
                        sdAdapter.Fill(dsDataSet, "PRODUCT")
                        Return dsDataSet
                    End Using
                End Using
            Catch tex As Threading.ThreadAbortException
                Trace.Exception(tex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New System.ApplicationException("clsDbPRODUCT.GetRecord: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region " Fill Methods "
    ''' <summary>
    ''' Loads every PRODUCT row into the caller's DataSet on a connection it opens and closes
    ''' itself, so it takes part in no caller transaction. If the DataSet has no PRODUCT table, Fill
    ''' creates one; if it has one, rows are appended, or updated in place when the table has a
    ''' primary key they match.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet)
        Using Trace As New modPerformance.TraceObject()
            Try
                'Build command string
                Dim strCommand As String

                ' With no ORDER BY, SQL Server returns rows in whatever order its plan yields;
                ' FillSort is the variant to use when order matters.
                strCommand = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                'Create connection
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened explicitly so it stays open for the whole fill, and
                    ' the Using block closes it even if the fill throws.
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
                        ' The whole table must load within five seconds, or the resulting
                        ' SqlException is wrapped below.
                        scCommand.CommandTimeout = 5

                        Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' Earlier contents of the DataSet are not cleared, so two calls on a
                            ' table without a primary key give every row twice.
                            sdAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tex As Threading.ThreadAbortException
                Trace.Exception(tex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' Every failure, from opening the connection to running the query, surfaces as one
                ' ApplicationException that keeps the original as InnerException.
                Throw New System.ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every PRODUCT row into the caller's DataSet sorted by strOrderBy, on its own
    ''' connection. strOrderBy is appended to the SQL verbatim, so it must be a valid ORDER BY list
    ''' over this query's columns, such as '[fldProductDescription], [fldProductCode] DESC'. An
    ''' empty string leaves a bare ORDER BY, and the resulting syntax error is wrapped below.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String)
        Using Trace As New modPerformance.TraceObject()
            Try
                'Build command string
                Dim strCommand As String

                ' The sort applies to the rows as they arrive; if the target table already holds
                ' rows, the new ones follow them, so the table as a whole is in order only when it
                ' starts empty.
                strCommand = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] ORDER BY " & strOrderBy

                'Create connection
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
                        ' Five seconds covers both the full read and the sort on the server.
                        scCommand.CommandTimeout = 5

                        Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tex As Threading.ThreadAbortException
                Trace.Exception(tex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New System.ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads into the caller's DataSet the PRODUCT rows matching every parameter exactly, on a
    ''' connection of its own, combining the WHERE building of GetRecord with the connection
    ''' handling of Fill. A call passing only a DataSet resolves to the parameterless Fill, because
    ''' Visual Basic prefers the overload that needs no ParamArray expansion.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())
        Using Trace As New modPerformance.TraceObject()
            Try
                'Build query command string
                Dim strCommand As String
                Dim spParam As SqlClient.SqlParameter
                Dim aList As New List(Of String)

                strCommand = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                'Add parameters
                For Each spParam In aspParams
                    ' The check runs before the connection is opened, so a bad name fails without
                    ' any database round trip.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Two parameters with the same name produce two conditions on one placeholder,
                    ' and the server then rejects the repeated parameter declaration when the
                    ' command runs.
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With an empty aspParams no WHERE is added, and the whole table is loaded, as in
                ' the parameterless Fill.
                If aList.Count > 0 Then strCommand &= " WHERE " & Join(aList.ToArray, " AND ")

                'Create connection
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened only after the SQL text is complete, so it is held
                    ' just for the fill.
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' Matching rows are appended to or merged into any existing PRODUCT
                            ' table rather than replacing it, so a filtered fill after a full one
                            ' leaves the other rows in place.
                            sdAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tex As Threading.ThreadAbortException
                Trace.Exception(tex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New System.ApplicationException( _
                    "clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads into the caller's DataSet the PRODUCT rows matching every parameter exactly, sorted by
    ''' strOrderBy, on its own connection. SQL requires WHERE before ORDER BY, which is why the sort
    ''' text is appended only after all conditions have been added.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())
        Using Trace As New modPerformance.TraceObject()
            Try
                'Build query command string
                Dim strCommand As String
                Dim spParam As SqlClient.SqlParameter
                Dim aList As New List(Of String)

                strCommand = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                'Add parameters
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If aList.Count > 0 Then strCommand &= " WHERE " & Join(aList.ToArray, " AND ")
                ' ORDER BY is added whether or not there are conditions: with no parameters the
                ' text ends 'FROM [PRODUCT] ORDER BY ' plus strOrderBy, the same query the other
                ' FillSort overload sends.
                strCommand &= " ORDER BY " & strOrderBy

                'Create connection
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The same parameter objects named in the WHERE text are bound here; each
                        ' placeholder there must have a parameter in this collection.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' As in the other fills, rows are added to whatever the DataSet's
                            ' PRODUCT table already holds.
                            sdAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tex As Threading.ThreadAbortException
                Trace.Exception(tex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New System.ApplicationException( _
                    "clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
