' Reads the Product table over a SqlConnection the caller supplies, as the read half of the
' partial clsDbProduct class. Each method builds a SELECT over one fixed column list. It may add a
' WHERE clause built from SqlParameter names ("@col" tests column [col]) or an ORDER BY, then
' fills a new clsDtProduct through a SqlDataAdapter. Row lookups return the first filled row as
' clsDrProduct or Nothing, and table readers return the whole table. Fill opens a closed
' connection for the call and closes it afterwards, but leaves an open one open.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions


Partial Public NotInheritable Class clsDbProduct

#Region "Table Read"

    ''' <summary>
    ''' Get a single Product data row based on the passed parameters.
    ''' </summary>
    ''' <param name="scConnection">The Sql connection used to retrieve the data row.</param>
    ''' <param name="aspParams">The Sql parameters used to define which data row to get.</param>
    ''' <returns>The data row.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrProduct
        ' The TraceObject scope encloses both the Try block and the Return, so it lives until a
        ' row is produced or an exception leaves the method. The handlers below call
        ' trace.Exception on it before rethrowing.
        Using trace As New modPerformance.TraceObject

            ' DEFAULT THE RETURN VALUE TO NULL
            Dim drRtn As clsDrProduct = Nothing

            ' BEGIN TRY
            Try

                ' DEFINE THE SQL COMMAND TEXT
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' CREATE THE COLLECTION OF SQL WHERE CLAUSES FOR THE SQL PARAMETERS
                Dim lstSqlWhereClauses As New List(Of String)
                ' Each parameter becomes one condition named after itself: a parameter
                ' "@fldProductCode" yields "[fldProductCode] = @fldProductCode". With no
                ' parameters nothing is added and no WHERE is appended, so the query reads the
                ' whole table and the first row returned is used.
                For Each spParam As SqlParameter In aspParams
                    ' The leading "@" is required because the name serves twice: as the
                    ' placeholder in the SQL text and, once stripped, as the column name. A name
                    ' like "fldProductCode" is refused before any SQL is sent.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This throw is inside the Try, so the general handler below catches it
                        ' and rewraps it. The caller gets an ApplicationException whose inner
                        ' exception is this one.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes "@" from both ends of the name, so "@fldProductPrice" becomes
                    ' the bracketed column fldProductPrice. The name itself is written into the
                    ' SQL text, while the value travels separately in the parameter.
                    lstSqlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' ADD THE WHERE CLAUSE TO THE SQL COMMAND TEXT
                If lstSqlWhereClauses.Count > 0 Then
                    ' The conditions are joined with AND, so every parameter must match. For
                    ' example, "@fldSpecieCode" and "@fldProductActive" give "WHERE
                    ' [fldSpecieCode] = @fldSpecieCode AND [fldProductActive] =
                    ' @fldProductActive".
                    strSQL &= " WHERE " & Join(lstSqlWhereClauses.ToArray, " AND ")
                End If

                ' CREATE THE COMMAND
                Using scmCommand As New SqlCommand(strSQL, scConnection)

                    ' PREPARE THE COMMAND
                    scmCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects are attached directly. The placeholders
                    ' written above bind to them by name, and the names agree because both come
                    ' from the same objects.
                    scmCommand.Parameters.AddRange(aspParams)

                    ' INSTANTIATE THE DA
                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        ' INSTANTIATE THE DT
                        Using dtDataTable As New clsDtProduct

                            ' FILL THE DT
                            sdaDataAdapter.Fill(dtDataTable)

                            ' SET THE RETURN VALUE IF A DR IS AVAILABLE
                            If dtDataTable.Rows.Count > 0 Then
                                ' Only the first row is kept, and the query has no ORDER BY, so
                                ' when several rows match the server decides which comes first.
                                ' The cast relies on clsDtProduct creating its rows as
                                ' clsDrProduct. With no match drRtn stays Nothing, which is the
                                ' not-found result.
                                drRtn = CType(dtDataTable.Rows(0), clsDrProduct)
                            End If

                        End Using

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is traced and then rethrown with a bare Throw, which keeps
                ' its type and stack trace instead of wrapping it like other errors.
                trace.Exception(ex)
                ' Leaving through this Catch also keeps the general Exception handler from seeing
                ' the abort, since only one Catch runs per exception.
                Throw
            Catch ex As Exception
                ' Every other failure reaches this handler and is traced before being wrapped.
                ' That includes the "@" check above, an unknown column name, a timeout after the
                ' 60 seconds set on the command, and a failed row cast.
                trace.Exception(ex)
                ' The original message is appended to the new text and the original exception
                ' becomes InnerException. Callers therefore catch ApplicationException and read
                ' the inner one for SqlClient details.
                Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            ' RETURN THE VALUE
            Return drRtn

        End Using
    End Function

    ''' <summary>
    ''' Get a single Product data row item based on the passed parameters.
    ''' </summary>
    ''' <param name="scConnection">The Sql connection used to retrieve the data row.</param>
    ''' <param name="aspParams">The Sql parameters used to define which record to get.</param>
    ''' <returns>The data row.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrProduct
        ' Works like the parameter-based GetDataRow except in how string values are compared. The
        ' TraceObject again spans both the query and the return.
        Using trace As New modPerformance.TraceObject

            ' DEFAULT THE RETURN VALUE TO NULL
            Dim drRtn As clsDrProduct = Nothing

            ' BEGIN TRY
            Try

                ' DEFINE THE SQL COMMAND TEXT
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' CREATE THE COLLECTION OF SQL WHERE CLAUSES FOR THE SQL PARAMETERS
                Dim lstSqlWhereClauses As New List(Of String)
                ' The same naming rule applies: "@name" maps to column [name]. An empty parameter
                ' list leaves the query unfiltered, so the first row of the whole table is
                ' returned.
                For Each spParam As SqlParameter In aspParams
                    ' The name check runs before the value test, so a bad name is refused whatever
                    ' its value.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The branch depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A String picks LIKE, while Integer, Decimal, Boolean,
                    ' DBNull.Value or Nothing pick "=", because none of these is a String.
                    If TypeOf spParam.Value Is String Then
                        ' Under LIKE, "%", "_" and "[" in the value have pattern meaning. A value
                        ' "BEEF%" for "@fldProductDescription" matches any description that starts
                        ' with BEEF, and only the first such row is returned.
                        lstSqlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A DBNull.Value parameter produces "column = NULL", which compares as
                        ' unknown under SQL Server's default ANSI_NULLS setting and so selects no
                        ' row.
                        lstSqlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' ADD THE WHERE CLAUSE TO THE SQL COMMAND TEXT
                If lstSqlWhereClauses.Count > 0 Then
                    ' AND joins LIKE and "=" conditions alike, so both must hold. For example:
                    ' "[fldProductDescription] LIKE @fldProductDescription AND [fldProductActive]
                    ' = @fldProductActive".
                    strSQL &= " WHERE " & Join(lstSqlWhereClauses.ToArray, " AND ")
                End If

                ' CREATE THE COMMAND
                Using scmCommand As New SqlCommand(strSQL, scConnection)

                    ' PREPARE THE COMMAND
                    scmCommand.CommandTimeout = 60
                    ' The pattern text is sent as a parameter value, so its wildcards are read by
                    ' LIKE as part of the pattern, not as SQL syntax.
                    scmCommand.Parameters.AddRange(aspParams)

                    ' INSTANTIATE THE DA
                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        ' INSTANTIATE THE DT
                        Using dtDataTable As New clsDtProduct

                            ' FILL THE DT
                            sdaDataAdapter.Fill(dtDataTable)

                            ' SET THE RETURN VALUE IF A DR IS AVAILABLE
                            If dtDataTable.Rows.Count > 0 Then
                                ' A pattern that matches many products still yields one row,
                                ' chosen by server order, because nothing sorts the result.
                                drRtn = CType(dtDataTable.Rows(0), clsDrProduct)
                            End If

                        End Using

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The wrapped exception keeps the original as InnerException. A SqlException
                ' raised by an unknown column name therefore stays reachable there.
                Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            ' RETURN THE VALUE
            Return drRtn

        End Using
    End Function

    ''' <summary>
    ''' Get a single Product data row based on the "PK" defined in the table.
    ''' </summary>
    ''' <param name="scConnection">The Sql Connection object used to get the record.</param>
    ''' <param name="strfldProductCode">The fldProductCode value used to define which data row to get.</param>
    ''' <returns>The data row.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal strfldProductCode As String) As clsDbProduct.clsDrProduct
        ' Looks a product up by code alone with a fixed WHERE clause. No name check or clause
        ' building is needed, and the TraceObject covers both the query and the return.
        Using trace As New modPerformance.TraceObject

            ' DEFAULT THE RETURN VALUE TO NULL
            Dim drRtn As clsDbProduct.clsDrProduct = Nothing

            ' BEGIN TRY
            Try

                ' DEFINE THE SQL COMMAND TEXT
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"

                ' CREATE THE COMMAND
                Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)

                    ' PREPARE THE COMMAND
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET value, so a String becomes an
                    ' nvarchar parameter. If strfldProductCode is Nothing, the parameter has no
                    ' value and SqlClient rejects the command as missing a parameter. That error
                    ' arrives as the wrapped ApplicationException below.
                    scmCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    ' INSTANTIATE THE DA
                    Using sdaDataAdapter As New System.Data.SqlClient.SqlDataAdapter(scmCommand)

                        ' INSTANTIATE THE DT
                        Using dtDataTable As New clsDbProduct.clsDtProduct

                            ' FILL THE DT
                            sdaDataAdapter.Fill(dtDataTable)

                            ' SET THE RETURN VALUE IF A DR IS AVAILABLE
                            If dtDataTable.Rows.Count > 0 Then
                                ' The code is matched with "=". If several rows share a code, only
                                ' the first one returned is kept, and a code with no row leaves
                                ' Nothing as the not-found result.
                                drRtn = CType(dtDataTable.Rows(0), clsDbProduct.clsDrProduct)
                            End If

                        End Using

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                ' The abort is rethrown untouched here too, so it never becomes an
                ' ApplicationException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            ' RETURN THE VALUE
            Return drRtn

        End Using
    End Function

    ''' <summary>
    ''' Get a all Product data rows in the table.
    ''' </summary>
    ''' <param name="scConnection">The Sql Connection object used to get the record.</param>
    ''' <returns>The data table.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDbProduct.clsDtProduct
        ' Reads every row with no filter and no ORDER BY, so row order is whatever the server
        ' returns. dtRtn is assigned before Fill and any failure throws, so a caller never
        ' receives the Nothing default. An empty table means the Product table has no rows.
        Using trace As New modPerformance.TraceObject

            ' DEFAULT THE RETURN VALUE TO NULL
            Dim dtRtn As clsDbProduct.clsDtProduct = Nothing

            ' BEGIN TRY
            Try

                ' DEFINE THE SQL COMMAND TEXT
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' CREATE THE COMMAND
                Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)

                    ' PREPARE THE COMMAND
                    scmCommand.CommandTimeout = 60

                    ' INSTANTIATE THE DA
                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        ' INSTANTIATE THE DT
                        dtRtn = New clsDbProduct.clsDtProduct

                        ' FILL THE DT
                        sdaDataAdapter.Fill(dtRtn)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                ' Rethrowing keeps the abort out of the general handler and its wrapping.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' On failure the table created above is discarded, so callers never see a partly
                ' filled result. On success the table is not disposed here; it passes to the
                ' caller, who owns it.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            ' RETURN THE VALUE
            Return dtRtn

        End Using
    End Function

    ''' <summary>
    ''' Get a all Product data rows in the table.
    ''' </summary>
    ''' <param name="strOrderBy">The order by statement.</param>
    ''' <param name="scConnection">The Sql Connection object used to get the record.</param>
    ''' <returns>The data table.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDbProduct.clsDtProduct
        ' The order string is validated before the SQL is built and is then pasted into the text,
        ' since ORDER BY cannot take a parameter. "[fldProductPrice] DESC, fldProductCode" passes,
        ' while "fldProductCode DESC," fails because a comma must be followed by a name. A bare
        ' number such as "2 DESC" also passes; SQL Server reads it as a position in the select
        ' list, here fldProductEANBarcode. Nothing or "" skips the check and becomes "ORDER BY
        ' (SELECT NULL)", a constant key that imposes no order.
        Using trace As New modPerformance.TraceObject

            ' DEFAULT THE RETURN VALUE TO NULL
            Dim dtRtn As clsDbProduct.clsDtProduct = Nothing

            ' BEGIN TRY
            Try

                ' ALLOW ONLY COLUMN NAMES, BRACKETS, COMMAS AND SORT DIRECTIONS IN THE ORDER BY STATEMENT
                If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    ' Only word characters, whitespace, brackets, commas and dots pass.
                    ' "fldProductCode DESC" is accepted, while "LEN(fldProductCode)" or text with
                    ' ";" or "-" is refused.
                    Throw New ApplicationException("Invalid order by statement: " & strOrderBy)
                End If

                ' DEFINE THE SQL COMMAND TEXT
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' CREATE THE COMMAND
                Using scmCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)

                    ' PREPARE THE COMMAND
                    scmCommand.CommandTimeout = 60

                    ' INSTANTIATE THE DA
                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        ' INSTANTIATE THE DT
                        dtRtn = New clsDbProduct.clsDtProduct

                        ' FILL THE DT
                        sdaDataAdapter.Fill(dtRtn)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                ' The abort keeps its type and stack and skips the wrapping below.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' A name that fits the pattern but is not a column, such as "fldUnknown", is
                ' caught only by the server. Its error arrives here and is wrapped like any other.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            ' RETURN THE VALUE
            Return dtRtn

        End Using
    End Function

    ''' <summary>
    ''' Get Product data using the passed parameters.
    ''' </summary>
    ''' <param name="scConnection">The Sql connection used to retrieve the data.</param>
    ''' <param name="aspParams">The Sql parameters used to define which records to get.</param>
    ''' <returns>The data table.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtProduct
        ' Returns every matching row rather than only the first. With no parameters it runs the
        ' same unfiltered query as the GetDataTable overload that takes only a connection.
        Using trace As New modPerformance.TraceObject

            ' DEFAULT THE RETURN VALUE TO NULL
            Dim dtRtn As clsDtProduct = Nothing

            ' BEGIN TRY
            Try

                ' DEFINE THE SQL COMMAND TEXT
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' CREATE THE COLLECTION OF SQL WHERE CLAUSES FOR THE SQL PARAMETERS
                Dim lstSqlWhereClauses As New List(Of String)
                ' Unlike GetDataRowLike, string values are compared with "=" here, so a "%" in a
                ' value is matched literally and not as a wildcard.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, a parameter "@fldProductCategoryID" with value 3 adds
                    ' "[fldProductCategoryID] = @fldProductCategoryID", selecting every row whose
                    ' fldProductCategoryID is 3.
                    lstSqlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' ADD THE WHERE CLAUSE TO THE SQL COMMAND TEXT
                If lstSqlWhereClauses.Count > 0 Then
                    ' Because the conditions are AND-joined, each extra parameter can only shrink
                    ' the result.
                    strSQL &= " WHERE " & Join(lstSqlWhereClauses.ToArray, " AND ")
                End If

                ' CREATE THE COMMAND
                Using scmCommand As New SqlCommand(strSQL, scConnection)

                    ' PREPARE THE COMMAND
                    scmCommand.CommandTimeout = 60
                    ' The values reach the server only through these objects. If no row matches,
                    ' the caller gets an empty table rather than Nothing, since dtRtn is created
                    ' before Fill.
                    scmCommand.Parameters.AddRange(aspParams)

                    ' INSTANTIATE THE DA
                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        ' INSTANTIATE THE DT
                        dtRtn = New clsDtProduct

                        ' FILL THE DT
                        sdaDataAdapter.Fill(dtRtn)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' As in the other table readers, the caller owns the returned table on success and
                ' receives only this wrapped exception on failure.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            ' RETURN THE VALUE
            Return dtRtn

        End Using
    End Function

#End Region

End Class
