' Reads rows of the PRODUCT table into a new clsDsPRODUCT dataset, using a connection and
' transaction that the caller supplies. Four methods turn each SqlParameter's name into a WHERE
' condition on the column of the same name and join the conditions with AND. The Like variants
' compare string values with LIKE, and the Sort variants append caller text as ORDER BY. Two
' further methods fetch rows by product code through a fixed @fldProductCode parameter. Every
' method runs inside a TraceObject scope and hands any exception to it. It then rethrows thread
' aborts unchanged and wraps everything else in an ApplicationException that names the table.
Imports System.Data.SqlClient
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbPRODUCT

#Region "Public Shared Functions"


    ''' <summary>
    ''' View all records
    ''' </summary>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">Current transaction object</param>
    ''' <param name="aspParams">WHERE criteria parameters (optional)</param>
    ''' <returns>Filled Dataset</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCT

        ' The TraceObject scope covers the whole method, including the Return. It is therefore
        ' disposed only after the result or the rethrown exception has left the method. Both catch
        ' blocks pass the exception to its Exception method before throwing.
        Using errInstance As New TraceObject

            ' Declared outside the Try so that it is still in scope at the Return after End Try;
            ' it is assigned only inside the innermost Using block.
            Dim dsTable As clsDsPRODUCT

            Try

                Dim strSQL As String
                Dim sqlParam As SqlParameter
                ' Holds one condition per entry of aspParams, in the order the caller passed them.
                Dim lstWhereParams As New List(Of String)

                ' The column list is written out instead of using *, so the dataset receives
                ' exactly these columns. The same list is repeated in each query below, so a
                ' column added to or removed from PRODUCT must be changed in every copy.
                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], " & _
                 "[fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], " & _
                 "[fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], " & _
                 "[fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], " & _
                 "[fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], " & _
                 "[fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], " & _
                 "[fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], " & _
                 "[fldProductTypeID], [fldProductTax], [fldProductWeightBase], " & _
                 "[fldSpecieCode], [fldProductPackage], [fldProductGrade], " & _
                 "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " & _
                 "[fldProductLevel], [fldProductPieces], [fldProductLevelWeight], " & _
                 "[fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], " & _
                 "[fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], " & _
                 "[fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], " & _
                 "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                 "[fldProductLocationID], [fldProductCustCode], [fldProductPackets], " & _
                 "[fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                 "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " & _
                 "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], " & _
                 "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                 "[fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], " & _
                 "[fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], " & _
                 "[fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], " & _
                 "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                 "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                 "[fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], " & _
                 "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], " & _
                 "[fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], " & _
                 "[fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], " & _
                 "[fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], " & _
                 "[fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], " & _
                 "[ProductMinPrice], [ProductPrice2], [fldProductCustom4], " & _
                 "[fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], " & _
                 "[ProductPosSortOrder] " & _
                 "FROM [PRODUCT]"

                ' An empty ParamArray, meaning a call with no criteria, skips this loop. The query
                ' then stays unfiltered and returns every row of PRODUCT.
                For Each sqlParam In aspParams

                    ' The column name is taken from the parameter name, so a name without '@'
                    ' cannot be mapped. This throw is inside the Try, so the caller receives it
                    ' wrapped by the general catch below, with this message appended to the outer
                    ' one.
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    ' Trim removes '@' from both ends to get the column name, so the parameter
                    ' name must match the column name. Example: a parameter named @fldSpecieCode
                    ' gives the condition [fldSpecieCode] = @fldSpecieCode. The value itself
                    ' travels as a parameter and never as SQL text.
                    lstWhereParams.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)

                Next

                ' With two parameters, @fldProductActive and @fldSpecieCode, the query ends in
                ' WHERE [fldProductActive] = @fldProductActive AND [fldSpecieCode] =
                ' @fldSpecieCode. A row must satisfy every condition; these methods cannot express
                ' OR.
                If (lstWhereParams.Count > 0) Then
                    strSQL += " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
                End If

                ' The command is bound to the caller's connection and transaction, so the read
                ' sees changes already made inside that transaction. A transaction passed here
                ' must belong to scConnection, or SqlClient rejects the command when it executes.
                Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Five-second limit. A slower query fails with a timeout SqlException, which
                    ' the general catch below wraps.
                    cmdSQL.CommandTimeout = 5
                    ' The caller's own SqlParameter objects are attached, not copies. A
                    ' SqlParameter that already sits in another command's collection cannot be
                    ' added again, so each call needs fresh parameter objects.
                    cmdSQL.Parameters.AddRange(aspParams)

                    Using sdaTable As New SqlDataAdapter(cmdSQL)

                        ' A new dataset is created on every call, so no two callers share a result
                        ' object.
                        dsTable = New clsDsPRODUCT()
                        ' Fill writes the rows into the dataset's table named PRODUCT. When
                        ' nothing matches, that table simply has no rows; the method does not
                        ' return Nothing.
                        sdaTable.Fill(dsTable, "PRODUCT")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                ' Thread aborts are reported and then rethrown with a bare Throw, which keeps the
                ' original exception and its stack trace. This catch must stay before the general
                ' one, which would otherwise catch and wrap it.
                errInstance.Exception(ex)
                Throw

            Catch ex As Exception

                ' Every other failure is reported and then replaced by an ApplicationException.
                ' This covers the missing-'@' check, SQL errors and timeouts. The new message
                ' combines a fixed prefix with the original message, and InnerException keeps the
                ' original exception, for example the SqlException.
                errInstance.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)

            End Try

            ' Reached only after a successful fill, because both catch blocks end by throwing.
            Return dsTable

        End Using

    End Function

    ''' <summary>
    ''' View all records in the given order
    ''' </summary>
    ''' <param name="strOrderBy">Text to be placed into the ORDER BY section of the SQL statement</param>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">Current transaction object</param>
    ''' <param name="aspParams">WHERE criteria parameters (optional)</param>
    ''' <returns>Filled Dataset</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCT

        ' Works like the ParamArray GetDataSet above, except that an ORDER BY clause is appended
        ' after the WHERE. The TraceObject scope and error handling are the same.
        Using errInstance As New TraceObject

            Dim dsTable As clsDsPRODUCT

            Try

                Dim strSQL As String
                Dim sqlParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                ' Same column list as the other queries; the columns in the result come only from
                ' this text.
                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], " & _
                 "[fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], " & _
                 "[fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], " & _
                 "[fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], " & _
                 "[fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], " & _
                 "[fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], " & _
                 "[fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], " & _
                 "[fldProductTypeID], [fldProductTax], [fldProductWeightBase], " & _
                 "[fldSpecieCode], [fldProductPackage], [fldProductGrade], " & _
                 "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " & _
                 "[fldProductLevel], [fldProductPieces], [fldProductLevelWeight], " & _
                 "[fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], " & _
                 "[fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], " & _
                 "[fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], " & _
                 "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                 "[fldProductLocationID], [fldProductCustCode], [fldProductPackets], " & _
                 "[fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                 "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " & _
                 "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], " & _
                 "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                 "[fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], " & _
                 "[fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], " & _
                 "[fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], " & _
                 "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                 "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                 "[fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], " & _
                 "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], " & _
                 "[fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], " & _
                 "[fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], " & _
                 "[fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], " & _
                 "[fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], " & _
                 "[ProductMinPrice], [ProductPrice2], [fldProductCustom4], " & _
                 "[fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], " & _
                 "[ProductPosSortOrder] " & _
                 "FROM [PRODUCT]"

                ' As above, each parameter becomes an equality condition on the column named after
                ' it. With an empty ParamArray every row is still returned, in the requested
                ' order.
                For Each sqlParam In aspParams

                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    lstWhereParams.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)

                Next

                ' SQL requires WHERE before ORDER BY, which is why the filter is joined here and
                ' the sort text is appended only afterwards.
                If (lstWhereParams.Count > 0) Then
                    strSQL += " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
                End If

                ' strOrderBy is inserted verbatim because SQL Server parameters carry only values,
                ' not column names or sort keywords. The caller must pass a valid ORDER BY list,
                ' such as [fldProductDescription] DESC, [fldProductCode]. An empty or Nothing
                ' string leaves a bare ORDER BY, which the server rejects; that failure surfaces
                ' as the wrapped ApplicationException.
                strSQL += " ORDER BY " & strOrderBy

                Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Same five-second limit. Sorting an unfiltered table counts against it too.
                    cmdSQL.CommandTimeout = 5
                    cmdSQL.Parameters.AddRange(aspParams)

                    Using sdaTable As New SqlDataAdapter(cmdSQL)

                        dsTable = New clsDsPRODUCT()
                        ' The adapter adds rows in the order the server returns them, so the rows
                        ' of the PRODUCT table follow strOrderBy.
                        sdaTable.Fill(dsTable, "PRODUCT")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                errInstance.Exception(ex)
                Throw

            Catch ex As Exception

                errInstance.Exception(ex)
                ' The original SqlException, for example one caused by an unknown column in
                ' strOrderBy, stays available as InnerException of the wrapper.
                Throw New ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)

            End Try

            Return dsTable

        End Using

    End Function

    ''' <summary>
    ''' View all records allowing searches on any attribute to be matched with the 
    ''' SQL LIKE command
    ''' </summary>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">Current transaction object</param>
    ''' <param name="aspParams">WHERE criteria parameters which will be combined using SQL LIKE when the parameter 
    ''' values are strings.
    ''' </param>
    ''' <returns>Filled Dataset</returns>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCT

        ' Same structure as the ParamArray GetDataSet. The difference is that each condition's
        ' operator depends on the runtime type of the parameter's value.
        Using errInstance As New TraceObject

            Dim dsTable As clsDsPRODUCT

            Try

                Dim strSQL As String
                Dim sqlParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], " & _
                 "[fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], " & _
                 "[fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], " & _
                 "[fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], " & _
                 "[fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], " & _
                 "[fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], " & _
                 "[fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], " & _
                 "[fldProductTypeID], [fldProductTax], [fldProductWeightBase], " & _
                 "[fldSpecieCode], [fldProductPackage], [fldProductGrade], " & _
                 "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " & _
                 "[fldProductLevel], [fldProductPieces], [fldProductLevelWeight], " & _
                 "[fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], " & _
                 "[fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], " & _
                 "[fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], " & _
                 "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                 "[fldProductLocationID], [fldProductCustCode], [fldProductPackets], " & _
                 "[fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                 "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " & _
                 "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], " & _
                 "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                 "[fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], " & _
                 "[fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], " & _
                 "[fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], " & _
                 "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                 "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                 "[fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], " & _
                 "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], " & _
                 "[fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], " & _
                 "[fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], " & _
                 "[fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], " & _
                 "[fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], " & _
                 "[ProductMinPrice], [ProductPrice2], [fldProductCustom4], " & _
                 "[fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], " & _
                 "[ProductPosSortOrder] " & _
                 "FROM [PRODUCT]"

                ' Each parameter still gives exactly one condition; only the operator in that
                ' condition varies.
                For Each sqlParam In aspParams

                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    ' The choice depends on Value, not on the parameter's SqlDbType. A String
                    ' value gets LIKE; anything else, including DBNull or a number, gets =.
                    ' Example: @fldProductDescription with value "BEEF%" gives
                    ' [fldProductDescription] LIKE @fldProductDescription, which matches
                    ' descriptions starting with BEEF. @fldProductTypeID with value 3 gives
                    ' [fldProductTypeID] = @fldProductTypeID.
                    If TypeOf (sqlParam.Value) Is String Then
                        ' No wildcards are added here. A string without % or _ acts like an exact
                        ' match, so callers must put the pattern characters into the value
                        ' themselves. Any % or _ in the value is treated by LIKE as a wildcard,
                        ' not as a literal character.
                        lstWhereParams.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sqlParam.ParameterName)
                    Else
                        lstWhereParams.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
                    End If

                Next

                ' Mixed conditions are still joined with AND, so a LIKE on one column and an
                ' equality on another must both hold for a row to be returned.
                If (lstWhereParams.Count > 0) Then
                    strSQL += " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
                End If

                Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSQL.CommandTimeout = 5
                    ' The pattern stays a parameter value, so its wildcards affect matching but
                    ' its text never becomes part of the statement.
                    cmdSQL.Parameters.AddRange(aspParams)

                    Using sdaTable As New SqlDataAdapter(cmdSQL)

                        dsTable = New clsDsPRODUCT()
                        ' Rows go into the PRODUCT table of a new dataset, as in the other
                        ' methods; no match leaves that table without rows.
                        sdaTable.Fill(dsTable, "PRODUCT")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                errInstance.Exception(ex)
                Throw

            Catch ex As Exception

                errInstance.Exception(ex)
                ' Reporting and wrapping work the same as in the other methods; the original
                ' exception is kept as InnerException.
                Throw New ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)

            End Try

            Return dsTable

        End Using

    End Function

    ''' <summary>
    ''' View all records in the given order allowing searches on any attribute to be matched with the 
    ''' SQL LIKE command
    ''' </summary>
    ''' <param name="strOrderBy">Text to be placed into the ORDER BY section of the SQL statement</param>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">Current transaction object</param>
    ''' <param name="aspParams">WHERE criteria parameters which will be combined using SQL LIKE when the parameter 
    ''' values are strings.
    ''' </param>
    ''' <returns>Filled Dataset</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCT

        ' Combines the two previous methods. Operators are chosen as in GetDataSetLike, and the
        ' caller's ORDER BY text is appended as in GetDataSetSort.
        Using errInstance As New TraceObject

            Dim dsTable As clsDsPRODUCT

            Try

                Dim strSQL As String
                Dim sqlParam As SqlParameter
                Dim lstWhereParams As New List(Of String)

                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], " & _
                 "[fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], " & _
                 "[fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], " & _
                 "[fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], " & _
                 "[fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], " & _
                 "[fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], " & _
                 "[fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], " & _
                 "[fldProductTypeID], [fldProductTax], [fldProductWeightBase], " & _
                 "[fldSpecieCode], [fldProductPackage], [fldProductGrade], " & _
                 "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " & _
                 "[fldProductLevel], [fldProductPieces], [fldProductLevelWeight], " & _
                 "[fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], " & _
                 "[fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], " & _
                 "[fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], " & _
                 "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                 "[fldProductLocationID], [fldProductCustCode], [fldProductPackets], " & _
                 "[fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                 "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " & _
                 "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], " & _
                 "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                 "[fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], " & _
                 "[fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], " & _
                 "[fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], " & _
                 "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                 "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                 "[fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], " & _
                 "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], " & _
                 "[fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], " & _
                 "[fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], " & _
                 "[fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], " & _
                 "[fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], " & _
                 "[ProductMinPrice], [ProductPrice2], [fldProductCustom4], " & _
                 "[fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], " & _
                 "[ProductPosSortOrder] " & _
                 "FROM [PRODUCT]"

                ' Any parameter whose name lacks '@' stops the method here, before the command is
                ' created; the caller receives that error wrapped by the general catch.
                For Each sqlParam In aspParams

                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    ' String values give LIKE and all other values give =, exactly as in
                    ' GetDataSetLike. For example, "%MINCE%" matches that text anywhere in the
                    ' column.
                    If TypeOf (sqlParam.Value) Is String Then
                        lstWhereParams.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sqlParam.ParameterName)
                    Else
                        lstWhereParams.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
                    End If

                Next

                ' The joined conditions must come before the ORDER BY text appended next.
                If (lstWhereParams.Count > 0) Then
                    strSQL += " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
                End If

                ' Appended after the WHERE clause and verbatim, so the same rules for strOrderBy
                ' apply as in GetDataSetSort, including the server error when it is empty.
                strSQL += " ORDER BY " & strOrderBy

                Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Five-second limit. A LIKE pattern that starts with % combined with a sort
                    ' can take longer than an equality filter.
                    cmdSQL.CommandTimeout = 5
                    cmdSQL.Parameters.AddRange(aspParams)

                    Using sdaTable As New SqlDataAdapter(cmdSQL)

                        dsTable = New clsDsPRODUCT()
                        ' Rows land in the PRODUCT table in the server's sorted order.
                        sdaTable.Fill(dsTable, "PRODUCT")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                errInstance.Exception(ex)
                ' Bare Throw keeps the original thread abort and its stack trace.
                Throw

            Catch ex As Exception

                errInstance.Exception(ex)
                ' The original exception stays available as InnerException.
                Throw New ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)

            End Try

            Return dsTable

        End Using

    End Function

    ''' <summary>
    ''' View a specific row in the table based on its PK
    ''' </summary>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">Current SQL Transaction</param>
    ''' <param name="strfldProductCode">PK field to use to filter</param>
    ''' <returns>Filled Dataset</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String) As clsDsPRODUCT

        ' This GetDataSet overload is chosen when the third argument is a String. With
        ' SqlParameter arguments, or with none, the ParamArray overload at the top is used
        ' instead.
        Using errInstance As New TraceObject

            Dim dsTable As clsDsPRODUCT

            Try

                ' The filter is fixed in the query text, so this method has no loop over
                ' parameters and no '@' check.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], " & _
                 "[fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], " & _
                 "[fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], " & _
                 "[fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], " & _
                 "[fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], " & _
                 "[fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], " & _
                 "[fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], " & _
                 "[fldProductTypeID], [fldProductTax], [fldProductWeightBase], " & _
                 "[fldSpecieCode], [fldProductPackage], [fldProductGrade], " & _
                 "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " & _
                 "[fldProductLevel], [fldProductPieces], [fldProductLevelWeight], " & _
                 "[fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], " & _
                 "[fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], " & _
                 "[fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], " & _
                 "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                 "[fldProductLocationID], [fldProductCustCode], [fldProductPackets], " & _
                 "[fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                 "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " & _
                 "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], " & _
                 "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                 "[fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], " & _
                 "[fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], " & _
                 "[fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], " & _
                 "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                 "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                 "[fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], " & _
                 "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], " & _
                 "[fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], " & _
                 "[fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], " & _
                 "[fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], " & _
                 "[fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], " & _
                 "[ProductMinPrice], [ProductPrice2], [fldProductCustom4], " & _
                 "[fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], " & _
                 "[ProductPosSortOrder] " & _
                 "FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"

                Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Same five-second limit as the other queries.
                    cmdSQL.CommandTimeout = 5
                    ' AddWithValue infers the parameter type from the String, so the code is sent
                    ' as Unicode text. Only rows whose fldProductCode equals it exactly are
                    ' returned.
                    cmdSQL.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    Using sdaTable As New SqlDataAdapter(cmdSQL)

                        dsTable = New clsDsPRODUCT()
                        ' An unknown code gives an empty PRODUCT table, not an exception.
                        sdaTable.Fill(dsTable, "PRODUCT")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                errInstance.Exception(ex)
                Throw

            Catch ex As Exception

                errInstance.Exception(ex)
                ' Errors are reported and wrapped with the same message prefix as the ParamArray
                ' GetDataSet; the original exception remains as InnerException.
                Throw New ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)

            End Try

            Return dsTable

        End Using

    End Function

    ''' <summary>
    ''' View a specific row in the table based on its PK
    ''' </summary>
    ''' <param name="scConnection">SQL Connection</param>
    ''' <param name="stTransaction">Current SQL Transaction</param>
    ''' <param name="strfldProductCode">PK field to use to filter</param>
    ''' <returns>Filled Dataset</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String) As clsDsPRODUCT

        ' Runs the same query with the same parameter as the product-code overload of GetDataSet.
        ' Only the prefix of the wrapped error message differs, and it names GetRecord.
        Using errInstance As New TraceObject

            Dim dsTable As clsDsPRODUCT

            Try

                ' Same column list and fixed product-code filter as the GetDataSet overload above.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], " & _
                 "[fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], " & _
                 "[fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], " & _
                 "[fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], " & _
                 "[fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], " & _
                 "[fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], " & _
                 "[fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], " & _
                 "[fldProductTypeID], [fldProductTax], [fldProductWeightBase], " & _
                 "[fldSpecieCode], [fldProductPackage], [fldProductGrade], " & _
                 "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " & _
                 "[fldProductLevel], [fldProductPieces], [fldProductLevelWeight], " & _
                 "[fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], " & _
                 "[fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], " & _
                 "[fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], " & _
                 "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                 "[fldProductLocationID], [fldProductCustCode], [fldProductPackets], " & _
                 "[fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                 "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " & _
                 "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], " & _
                 "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                 "[fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], " & _
                 "[fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], " & _
                 "[fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], " & _
                 "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                 "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                 "[fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], " & _
                 "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], " & _
                 "[fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], " & _
                 "[fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], " & _
                 "[fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], " & _
                 "[fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], " & _
                 "[ProductMinPrice], [ProductPrice2], [fldProductCustom4], " & _
                 "[fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], " & _
                 "[ProductPosSortOrder] " & _
                 "FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"

                Using cmdSQL As New SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSQL.CommandTimeout = 5
                    ' The code is always passed through the parameter, so quotes or brackets in it
                    ' cannot change the statement.
                    cmdSQL.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    Using sdaTable As New SqlDataAdapter(cmdSQL)

                        dsTable = New clsDsPRODUCT()
                        ' The result is the full dataset, not a single row. A missing code gives a
                        ' PRODUCT table with no rows, not Nothing or an exception.
                        sdaTable.Fill(dsTable, "PRODUCT")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                errInstance.Exception(ex)
                Throw

            Catch ex As Exception

                errInstance.Exception(ex)
                ' The prefix names GetRecord, and the original exception stays as InnerException.
                Throw New ApplicationException("clsDbPRODUCT.GetRecord: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)

            End Try

            ' Reached only when the fill finished, because both catch blocks throw.
            Return dsTable

        End Using

    End Function

#End Region

End Class
