' Reads rows of the PRODUCT table into typed containers through a connection and transaction that
' the caller supplies. Every query selects the same fixed column list. The four table functions
' return a clsDtPRODUCT filtered either by a caller-built list of SqlParameters or by one product
' code. The two dataset functions return a clsDsPRODUCT holding the whole table. Each "Sort"
' variant appends the caller's ORDER BY text. Every function runs inside a TraceObject scope with
' a 5-second command timeout, and any failure is logged and rethrown as an ApplicationException
' that wraps the original.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

#Region " GetDataTable for LIKE "
    ''' <summary>
    ''' Derives the WHERE clause from the parameters themselves: each parameter name, minus its '@',
    ''' is used as a column name. A String value is matched with LIKE and any other value with =,
    ''' and all conditions are joined with AND. With no parameters the query returns every row.
    ''' </summary>
    Friend Shared Function GetDataTableLike(
    ByVal scConnection As System.Data.SqlClient.SqlConnection,
    ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
    ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPRODUCT
        ' The trace scope encloses the whole Try, including both Catch blocks, so exceptions are
        ' logged through objTrace before it is disposed.
        Using objTrace As New TraceObject
            Try
                ' Collects one condition per parameter, in the order the parameters were passed.
                Dim strWhere As New System.Collections.Generic.List(Of String)

                ' The column list is repeated word for word in every function of this class, so a
                ' column added or renamed here must be changed in all six queries to keep the
                ' results consistent.
                Dim strSelect As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                ' This check runs inside the Try, so the '@' error below reaches the caller
                ' wrapped by the general Catch: its message gets the "Error retrieving data"
                ' prefix, and the original error becomes its InnerException.
                For Each mySqlParameter As SqlParameter In aspParams
                    ' The name must start with '@' because the same string serves both as the SQL
                    ' placeholder and, once stripped, as the column name. Without the '@' the
                    ' placeholder in the generated text would be read as a column reference
                    ' instead.
                    If Not mySqlParameter.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException(
                        "Parameter name missing leading '@'. Parameter: " & mySqlParameter.ParameterName)
                    End If
                    ' The operator is chosen by the runtime type of Value. For example, a String
                    ' "Beef%" on @fldProductDescription gives a LIKE match, while an Integer 3 on
                    ' @fldProductTypeID gives an exact match. DBNull.Value is not a String, so it
                    ' takes the "=" branch.
                    If TypeOf mySqlParameter.Value Is String Then
                        ' Trim removes '@' from both ends, so "@fldProductDescription" becomes the
                        ' column [fldProductDescription]. Wildcards are not added here: a value
                        ' without % or _ only matches whole strings, and any % or _ the caller
                        ' includes acts as a wildcard.
                        strWhere.Add(("[" & mySqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & mySqlParameter.ParameterName))
                    Else
                        ' Used for numbers, booleans, dates and every other non-String value, so
                        ' these filters require exact equality.
                        strWhere.Add(("[" & mySqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & mySqlParameter.ParameterName))
                    End If
                Next
                ' Example: parameters @fldSpecieCode = "B%" and @fldProductActive = True produce "
                ' WHERE [fldSpecieCode] LIKE @fldSpecieCode AND [fldProductActive] =
                ' @fldProductActive".
                If strWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If

                ' Passing stTransaction ties the read to the caller's transaction, so rows the
                ' caller has changed but not yet committed are visible. The transaction must
                ' belong to scConnection. It may be Nothing only when no local transaction is
                ' pending on that connection.
                Using scmdQuery As New SqlCommand(strSelect, scConnection, stTransaction)
                    ' The timeout is in seconds. A query on a large table or one blocked by locks
                    ' that runs past 5 seconds fails with a SqlException, which is then wrapped by
                    ' the general Catch.
                    scmdQuery.CommandTimeout = 5
                    ' The caller's own SqlParameter objects are attached to this command. AddRange
                    ' rejects a parameter that already sits in another command's collection, so
                    ' each call needs fresh parameter instances.
                    scmdQuery.Parameters.AddRange(aspParams)

                    ' Returning from inside these Using blocks disposes the adapter and the
                    ' command before control leaves. The filled table holds its rows in memory, so
                    ' it stays usable after both are disposed.
                    Using sdaQuery As New SqlDataAdapter(scmdQuery)
                        Dim datData As New clsDtPRODUCT
                        ' Fill opens the connection itself if it is closed and closes it again
                        ' afterwards. When a transaction is passed, the connection must already be
                        ' open. No matching rows gives an empty table, not an error.
                        sdaQuery.Fill(datData)
                        Return datData
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' This clause must stay above the general Exception clause; otherwise a thread
                ' abort would be wrapped in an ApplicationException like any other error.
                objTrace.Exception(ex)
                Throw ' don't trap thread aborts.
            Catch ex As Exception
                ' Every other failure, such as a bad column name, a timeout or a SQL syntax error,
                ' is logged here before being wrapped.
                objTrace.Exception(ex)
                ' The original exception is kept as InnerException, so callers can still inspect a
                ' SqlException's number or details through it.
                Throw New System.ApplicationException(
                "clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Function ' GetDataTableLike
#End Region

#Region " GetDataTable for Like and sorted "
    ''' <summary>
    ''' Builds the same filtered query as GetDataTableLike and then sorts it with the caller's ORDER
    ''' BY text.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(
    ByVal strOrderBy As String,
    ByVal scConnection As System.Data.SqlClient.SqlConnection,
    ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
    ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPRODUCT
        Using objTrace As New TraceObject
            Try
                Dim strWhere As New System.Collections.Generic.List(Of String)

                ' The column list, the filter rules and the validation of '@' names below match
                ' GetDataTableLike exactly, so any change to one function must be mirrored in the
                ' other.
                Dim strSelect As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                For Each mySqlParameter As SqlParameter In aspParams
                    If Not mySqlParameter.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException(
                        "Parameter name missing leading '@'. Parameter: " & mySqlParameter.ParameterName)
                    End If
                    ' A String value gives LIKE and any other type gives =, exactly as in
                    ' GetDataTableLike.
                    If TypeOf mySqlParameter.Value Is String Then
                        strWhere.Add(("[" & mySqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & mySqlParameter.ParameterName))
                    Else
                        strWhere.Add(("[" & mySqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & mySqlParameter.ParameterName))
                    End If
                Next
                ' With no parameters the WHERE clause is left out, but the ORDER BY is still
                ' appended, so the whole table comes back sorted.
                If strWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(strWhere.ToArray(), " AND ")
                End If
                ' strOrderBy is inserted into the SQL text exactly as given, so it must be a valid
                ' ORDER BY list such as "[fldProductDescription] DESC, [fldProductCode]". An empty
                ' or blank string leaves a bare " ORDER BY ", which fails when the query runs and
                ' surfaces as the wrapped ApplicationException.
                strSelect &= " ORDER BY " & strOrderBy

                ' The command runs on the caller's connection and transaction, with the same rules
                ' as in GetDataTableLike.
                Using scmdQuery As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmdQuery.CommandTimeout = 5
                    ' The placeholders in the generated WHERE text are bound to these same
                    ' parameter objects by name.
                    scmdQuery.Parameters.AddRange(aspParams)

                    Using sdaQuery As New SqlDataAdapter(scmdQuery)
                        Dim datData As New clsDtPRODUCT
                        ' Rows arrive in the order given by strOrderBy, and Fill keeps that order
                        ' in the returned table.
                        sdaQuery.Fill(datData)
                        Return datData
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown unchanged, not wrapped.
                objTrace.Exception(ex)
                Throw ' don't trap thread aborts.
            Catch ex As Exception
                ' Errors from a bad strOrderBy land here as well, so a malformed sort expression
                ' shows up as a retrieval error.
                objTrace.Exception(ex)
                Throw New System.ApplicationException(
                "clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Function ' GetDataTableLikeSort
#End Region

#Region " GetDataTable for parent key fields: [fldProductCode] "
    ''' <summary>
    ''' Selects the rows whose fldProductCode equals the given code. An unknown code returns an
    ''' empty table rather than raising an error, so callers must check the row count.
    ''' </summary>
    Friend Shared Function GetDataTable(
    ByVal scConnection As System.Data.SqlClient.SqlConnection,
    ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
    ByVal strfldProductCode As String) As clsDtPRODUCT
        Using objTrace As New TraceObject
            Try
                ' The filter is exact equality, so no wildcard matching applies to the code,
                ' unlike the Like functions.
                Dim strSelect As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"
                Using scmdQuery As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmdQuery.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the .NET String, so the code is sent
                    ' as an NVarChar value.
                    scmdQuery.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    Using sdaQuery As New SqlDataAdapter(scmdQuery)
                        Dim datData As New clsDtPRODUCT
                        ' The returned table holds every row that matches the code; the query
                        ' itself does not limit how many.
                        sdaQuery.Fill(datData)
                        Return datData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw ' don't trap thread aborts.
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The message names the table being read, and the original error is kept as
                ' InnerException.
                Throw New System.ApplicationException(
                "clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Function ' GetDataTable
#End Region

#Region " GetDataTable sorted for parent key fields: [fldProductCode] "
    ''' <summary>
    ''' Same lookup by product code as GetDataTable, with the caller's ORDER BY text added after the
    ''' WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableSort(
    ByVal strOrderBy As String,
    ByVal scConnection As System.Data.SqlClient.SqlConnection,
    ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
    ByVal strfldProductCode As String) As clsDtPRODUCT
        Using objTrace As New TraceObject
            Try
                ' strOrderBy is appended after the fixed WHERE clause, so it must be a valid sort
                ' list. For example, "[fldProductDescription]" gives "... WHERE [fldProductCode] =
                ' @fldProductCode ORDER BY [fldProductDescription]".
                Dim strSelect As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode ORDER BY " & strOrderBy
                Using scmdQuery As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmdQuery.CommandTimeout = 5
                    ' Only the code is sent as a parameter; the sort text is already part of the
                    ' command string.
                    scmdQuery.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    Using sdaQuery As New SqlDataAdapter(scmdQuery)
                        Dim datData As New clsDtPRODUCT
                        sdaQuery.Fill(datData)
                        ' If the code is not found, the empty table is still returned normally;
                        ' the sort has no effect in that case.
                        Return datData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw ' don't trap thread aborts.
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException(
                "clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Function ' GetDataTableSort
#End Region

#Region " GetDataSet "
    ''' <summary>
    ''' Reads every PRODUCT row, with no filter, into a new clsDsPRODUCT.
    ''' </summary>
    Friend Shared Function GetDataSet(
    ByVal scConnection As System.Data.SqlClient.SqlConnection,
    ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDsPRODUCT
        Using objTrace As New TraceObject
            Try
                ' With no WHERE clause the cost grows with the size of the table, and the 5-second
                ' timeout below applies to the whole read.
                Dim strSelect As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                Using scmdQuery As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmdQuery.CommandTimeout = 5

                    Using sdaQuery As New SqlDataAdapter(scmdQuery)
                        Dim datData As New clsDsPRODUCT
                        ' The rows go into the dataset's table named "PRODUCT". If the dataset has
                        ' no table by that name, the adapter creates one by default, so the name
                        ' must match the typed table for the rows to land in it.
                        sdaQuery.Fill(datData, "PRODUCT")
                        Return datData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw ' don't trap thread aborts.
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The message names GetDataSet, and the cause is kept as InnerException.
                Throw New System.ApplicationException(
                "clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Function ' GetDataSet
#End Region

#Region " GetDataSet sorted "
    ''' <summary>
    ''' Same unfiltered read as GetDataSet, with the caller's ORDER BY text appended. It has the
    ''' same rules for strOrderBy as the other sorted functions.
    ''' </summary>
    Friend Shared Function GetDataSetSort(
    ByVal strOrderBy As String,
    ByVal scConnection As System.Data.SqlClient.SqlConnection,
    ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDsPRODUCT
        Using objTrace As New TraceObject
            Try
                ' Here ORDER BY follows the table name directly, since there is no WHERE clause.
                ' An empty strOrderBy makes the SQL invalid.
                Dim strSelect As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] ORDER BY " & strOrderBy
                Using scmdQuery As New SqlCommand(strSelect, scConnection, stTransaction)
                    scmdQuery.CommandTimeout = 5

                    Using sdaQuery As New SqlDataAdapter(scmdQuery)
                        Dim datData As New clsDsPRODUCT
                        ' The rows are added to the "PRODUCT" table of the new dataset in the
                        ' requested order.
                        sdaQuery.Fill(datData, "PRODUCT")
                        Return datData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw ' don't trap thread aborts.
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Failures caused by the sort text are reported with the same generic retrieval
                ' message as any other error.
                Throw New System.ApplicationException(
                "clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Function ' GetDataSetSort
#End Region

End Class
