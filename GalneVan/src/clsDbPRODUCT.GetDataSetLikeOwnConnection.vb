' Reads rows of the PRODUCT table into a new clsDsPRODUCT typed DataSet through six Shared
' functions built on one pattern. Each builds a SELECT over a fixed column list and can add a
' WHERE clause whose columns come from the names of caller-supplied SqlParameters: equality, or
' LIKE for String values in the Like variants. The Sort variants also append the caller's ORDER BY
' text. Each call opens and closes its own SqlConnection from g_strConnectionString, the only
' state the functions share. Failures are logged on a trace object and rethrown as
' ApplicationException, except ThreadAbortException, which passes through unchanged.
Partial Public NotInheritable Class clsDbPRODUCT
#Region "GetDataSet Overloads"
    ''' <summary>
    ''' Retrieves all records from the PRODUCT table
    ''' </summary>
    ''' <returns>A DataSet containing all records within the PRODUCT table</returns>
    Friend Shared Function GetDataSet() As clsDsPRODUCT
        ' Calling GetDataSet with no arguments binds to this overload rather than the ParamArray
        ' one, because Visual Basic prefers a candidate that needs no ParamArray expansion. The
        ' trace object spans the whole call, including the Return, so it is disposed only after ds
        ' is produced or an exception leaves the method.
        Using clsTrace As New modPerformance.TraceObject()
            ' Left unassigned here because every Catch branch below rethrows, so Return ds is
            ' reached only after Fill has run and ds holds a filled DataSet.
            Dim ds As clsDsPRODUCT
            Try
                ' The same column list appears in all six functions and names columns of the
                ' PRODUCT table. If a listed column is renamed or dropped on the server, the query
                ' is rejected and the caller sees an ApplicationException.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                ' A new connection is created and opened for each call and disposed at End Using
                ' even when Fill throws, so no connection outlives the method.
                Using sqlConn As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlCmd As New Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        ' Five seconds instead of the 30-second ADO.NET default. An unfiltered
                        ' read of the whole table that runs longer fails with a timeout
                        ' SqlException, which the general Catch wraps.
                        sqlCmd.CommandTimeout = 5
                        Using sqlDA As New Data.SqlClient.SqlDataAdapter(sqlCmd)
                            ds = New clsDsPRODUCT()
                            ' Fill maps the result set onto the DataSet table named PRODUCT.
                            ' Because the connection was opened explicitly above, Fill leaves it
                            ' open rather than closing it itself.
                            sqlDA.Fill(ds, "PRODUCT")
                        End Using
                    End Using
                    ' Closes the connection that Fill left open. On the exception path this line
                    ' is skipped, and the surrounding Using still disposes the connection.
                    sqlConn.Close()
                End Using
            Catch thrdEx As Threading.ThreadAbortException
                ' Logged, then rethrown with a bare Throw so the original exception and stack pass
                ' through unwrapped. The runtime would re-raise an abort at the end of the Catch
                ' in any case.
                clsTrace.Exception(thrdEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' Any other failure while opening, querying or filling is logged and replaced by
                ' an ApplicationException carrying the table name and the original message. The
                ' original stays available as InnerException for callers that need the
                ' SqlException details.
                Throw New ApplicationException(String.Format("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": {0}", ex.Message), ex)
            End Try
            Return ds
        End Using
    End Function ' End GetDataSet

    ''' <summary>
    ''' Retrieves all records from the PRODUCT table
    ''' </summary>
    ''' <returns>A DataSet containing all records within the PRODUCT table</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPRODUCT
        ' Same as the parameterless GetDataSet except that strOrderBy follows ORDER BY. A call to
        ' GetDataSetSort with a single string binds here, not to the ParamArray overload.
        Using clsTrace As New modPerformance.TraceObject()
            Dim ds As clsDsPRODUCT
            Try
                ' strOrderBy is inserted unchanged, so it must be a valid ORDER BY list such as
                ' "[fldProductDescription] DESC, [fldProductCode]". Nothing or an empty string
                ' leaves a bare "ORDER BY" that the server rejects, reported as
                ' ApplicationException.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] ORDER BY " + strOrderBy

                Using sqlConn As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlCmd As New Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        ' The sort runs inside the same five-second limit, so ordering a large
                        ' result on an unindexed column adds server time that counts against this
                        ' timeout.
                        sqlCmd.CommandTimeout = 5
                        Using sqlDA As New Data.SqlClient.SqlDataAdapter(sqlCmd)
                            ds = New clsDsPRODUCT()
                            ' Rows arrive in strOrderBy order and Fill appends them in that order,
                            ' so the DataTable's row order reflects the requested sort.
                            sqlDA.Fill(ds, "PRODUCT")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch thrdEx As Threading.ThreadAbortException
                clsTrace.Exception(thrdEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": {0}", ex.Message), ex)
            End Try
            Return ds
        End Using
    End Function ' End GetDataSetSort

    ''' <summary>
    ''' Retrieves all records from PRODUCT table if the values in the SqlParameters match the field values.  Uses the field name from the SqlParameter name along with an equals comparison
    ''' </summary>
    ''' <param name="aspParams">An array of SqlParameters that are used in the WHERE clause of the SELECT statement.  The field name is determined by the SqlParameter name.</param>
    ''' <returns>A DataSet containing all records within the PRODUCT table that match the input parameters</returns>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As Data.SqlClient.SqlParameter) As clsDsPRODUCT
        Using clsTrace As New modPerformance.TraceObject()
            Dim ds As clsDsPRODUCT
            Try
                ' Collects one condition per parameter. The conditions are later joined with AND,
                ' so a row must satisfy every one of them to be returned.
                Dim lstWhereClause As New List(Of String)
                Dim strSql As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' An explicitly passed empty array arrives here and adds no condition, so the
                ' whole table is returned. Passing Nothing makes For Each throw, and that
                ' exception is wrapped like any other failure.
                For Each sp As Data.SqlClient.SqlParameter In aspParams
                    ' The name must start with '@' because the same name serves as the placeholder
                    ' in the SQL text and, once stripped, as the column name. This exception is
                    ' raised inside the Try, so the caller receives it wrapped in the general
                    ' ApplicationException, with this message as InnerException.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", sp.ParameterName))
                    End If
                    ' Trim removes '@' from both ends of the name to get the column. For example,
                    ' a parameter named @fldSpecieCode yields "[fldSpecieCode] = @fldSpecieCode".
                    ' Square brackets around the column let names be passed exactly as stored.
                    lstWhereClause.Add(String.Format("[{0}] = {1}", sp.ParameterName.Trim("@"c), sp.ParameterName))
                Next sp
                ' Parameters @fldProductActive and @fldSpecieCode give " WHERE [fldProductActive]
                ' = @fldProductActive AND [fldSpecieCode] = @fldSpecieCode". With no conditions
                ' the statement stays unfiltered.
                If lstWhereClause.Count > 0 Then strSql += " WHERE " + Join(lstWhereClause.ToArray(), " AND ")

                Using sqlConn As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlCmd As New Data.SqlClient.SqlCommand(strSql, sqlConn)
                        sqlCmd.CommandTimeout = 5
                        ' The caller's parameter objects are attached directly, and an
                        ' SqlParameter can belong to only one SqlParameterCollection. An object
                        ' already held by another command's collection makes AddRange throw, so
                        ' callers build new parameters for each call.
                        sqlCmd.Parameters.AddRange(aspParams)
                        Using sqlDA As New Data.SqlClient.SqlDataAdapter(sqlCmd)
                            ds = New clsDsPRODUCT()
                            ' Only rows matching every supplied value are loaded. A parameter
                            ' whose Value is DBNull is still compared with =, which matches no
                            ' NULL column under the default ANSI_NULLS setting.
                            sqlDA.Fill(ds, "PRODUCT")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch thrdEx As Threading.ThreadAbortException
                clsTrace.Exception(thrdEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": {0}", ex.Message), ex)
            End Try
            Return ds
        End Using
    End Function ' End GetDataSet

    ''' <summary>
    ''' Retrieves all records from PRODUCT table if the values in the SqlParameters match the field values.  Uses the field name from the SqlParameter name along with an equals comparison
    ''' </summary>
    ''' <param name="aspParams">An array of SqlParameters that are used in the WHERE clause of the SELECT statement.  The field name is determined by the SqlParameter name.</param>
    ''' <returns>A DataSet containing all records within the PRODUCT table that match the input parameters</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As Data.SqlClient.SqlParameter) As clsDsPRODUCT
        ' Combines the filtering of the ParamArray GetDataSet with the ordering of GetDataSetSort.
        ' The sort text comes first because Visual Basic requires a ParamArray to be the last
        ' parameter.
        Using clsTrace As New modPerformance.TraceObject()
            Dim ds As clsDsPRODUCT
            Try
                Dim lstWhereClause As New List(Of String)
                Dim strSql As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                For Each sp As Data.SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", sp.ParameterName))
                    End If
                    ' Equality only, so string values are matched exactly and any '%' or '_'
                    ' inside a value is compared as a literal character, unlike in the Like
                    ' variants.
                    lstWhereClause.Add(String.Format("[{0}] = {1}", sp.ParameterName.Trim("@"c), sp.ParameterName))
                Next sp
                If lstWhereClause.Count > 0 Then strSql += " WHERE " + Join(lstWhereClause.ToArray(), " AND ")
                ' ORDER BY must follow the WHERE clause. For example: "... WHERE
                ' [fldProductActive] = @fldProductActive ORDER BY [fldProductDescription]".
                ' Appending it before the WHERE text would produce SQL the server rejects.
                strSql += " ORDER BY " + strOrderBy

                Using sqlConn As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlCmd As New Data.SqlClient.SqlCommand(strSql, sqlConn)
                        sqlCmd.CommandTimeout = 5
                        ' The parameter names match the placeholders built above because both come
                        ' from the same ParameterName, so every placeholder in the text has a
                        ' value.
                        sqlCmd.Parameters.AddRange(aspParams)
                        Using sqlDA As New Data.SqlClient.SqlDataAdapter(sqlCmd)
                            ds = New clsDsPRODUCT()
                            sqlDA.Fill(ds, "PRODUCT")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch thrdEx As Threading.ThreadAbortException
                clsTrace.Exception(thrdEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": {0}", ex.Message), ex)
            End Try
            Return ds
        End Using
    End Function ' End GetDataSetSort

    ''' <summary>
    ''' Retrieves all records from PRODUCT table if the values in the SqlParameters match the field values.  Uses the field name from the SqlParameter name along with a LIKE comparison for strings and equals comparison for all other values
    ''' </summary>
    ''' <param name="aspParams">An array of SqlParameters that are used in the WHERE clause of the SELECT statement.  The field name is determined by the SqlParameter name.</param>
    ''' <returns>A DataSet containing all records within the PRODUCT table that match the input parameters</returns>
    ''' <remarks>
    ''' A LIKE comparison is used unless the value is not a string
    ''' </remarks>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As Data.SqlClient.SqlParameter) As clsDsPRODUCT
        Using clsTrace As New modPerformance.TraceObject()
            Dim ds As clsDsPRODUCT
            Try
                Dim lstWhereClause As New List(Of String)
                Dim strSql As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                For Each sp As Data.SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", sp.ParameterName))
                    End If
                    ' The operator depends on the runtime type of Value, not on SqlDbType. A
                    ' String value uses LIKE, while an Integer, Boolean, Decimal, Nothing or
                    ' DBNull.Value uses =, so a text column filtered with a non-String value is
                    ' still compared exactly.
                    If TypeOf sp.Value Is String Then
                        ' LIKE applies the caller's wildcards as given, and no '%' is added. So
                        ' "Beef%" matches descriptions starting with Beef, "%Beef%" matches those
                        ' containing it, and "Beef" alone behaves like an equality match.
                        lstWhereClause.Add(String.Format("[{0}] LIKE {1}", sp.ParameterName.Trim("@"c), sp.ParameterName))
                    Else
                        ' A non-string value such as @fldProductTypeID = 2 gives
                        ' "[fldProductTypeID] = @fldProductTypeID", the same condition the
                        ' equality overloads build.
                        lstWhereClause.Add(String.Format("[{0}] = {1}", sp.ParameterName.Trim("@"c), sp.ParameterName))
                    End If
                Next sp
                ' @fldProductDescription = "Lamb%" with @fldProductActive = True gives " WHERE
                ' [fldProductDescription] LIKE @fldProductDescription AND [fldProductActive] =
                ' @fldProductActive".
                If lstWhereClause.Count > 0 Then strSql += " WHERE " + Join(lstWhereClause.ToArray(), " AND ")

                Using sqlConn As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlCmd As New Data.SqlClient.SqlCommand(strSql, sqlConn)
                        sqlCmd.CommandTimeout = 5
                        ' The wildcard text travels inside the parameter value, so the server
                        ' interprets '%' and '_' as LIKE wildcards. To match one literally, the
                        ' caller must escape it in the value, for example as '[_]'.
                        sqlCmd.Parameters.AddRange(aspParams)
                        Using sqlDA As New Data.SqlClient.SqlDataAdapter(sqlCmd)
                            ds = New clsDsPRODUCT()
                            sqlDA.Fill(ds, "PRODUCT")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch thrdEx As Threading.ThreadAbortException
                clsTrace.Exception(thrdEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": {0}", ex.Message), ex)
            End Try
            Return ds
        End Using
    End Function ' End GetDataSetLike

    ''' <summary>
    ''' Retrieves all records from PRODUCT table if the values in the SqlParameters match the field values.  Uses the field name from the SqlParameter name along with a LIKE comparison for strings and equals comparison for all other values
    ''' </summary>
    ''' <param name="aspParams">An array of SqlParameters that are used in the WHERE clause of the SELECT statement.  The field name is determined by the SqlParameter name.</param>
    ''' <returns>A DataSet containing all records within the PRODUCT table that match the input parameters</returns>
    ''' <remarks>
    ''' A LIKE comparison is used unless the value is not a string
    ''' </remarks>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As Data.SqlClient.SqlParameter) As clsDsPRODUCT
        Using clsTrace As New modPerformance.TraceObject()
            Dim ds As clsDsPRODUCT
            Try
                Dim lstWhereClause As New List(Of String)
                Dim strSql As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                For Each sp As Data.SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(String.Format("Parameter name missing leading '@'. Parameter: {0}", sp.ParameterName))
                    End If
                    ' Same operator rule as GetDataSetLike: String values use LIKE, and every
                    ' other value, including Nothing, uses =.
                    If TypeOf sp.Value Is String Then
                        lstWhereClause.Add(String.Format("[{0}] LIKE {1}", sp.ParameterName.Trim("@"c), sp.ParameterName))
                    Else
                        lstWhereClause.Add(String.Format("[{0}] = {1}", sp.ParameterName.Trim("@"c), sp.ParameterName))
                    End If
                Next sp
                If lstWhereClause.Count > 0 Then strSql += " WHERE " + Join(lstWhereClause.ToArray(), " AND ")
                ' The LIKE filter and the ordering combine, e.g. "... WHERE
                ' [fldProductDescription] LIKE @fldProductDescription ORDER BY
                ' [fldProductDescription]". strOrderBy goes in unchanged, so any column names in
                ' it that need quoting must carry their own brackets.
                strSql += " ORDER BY " + strOrderBy

                Using sqlConn As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlCmd As New Data.SqlClient.SqlCommand(strSql, sqlConn)
                        sqlCmd.CommandTimeout = 5
                        sqlCmd.Parameters.AddRange(aspParams)
                        Using sqlDA As New Data.SqlClient.SqlDataAdapter(sqlCmd)
                            ds = New clsDsPRODUCT()
                            ' Each call creates a new DataSet instance and nothing is cached, so
                            ' repeated calls read the table again.
                            sqlDA.Fill(ds, "PRODUCT")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch thrdEx As Threading.ThreadAbortException
                clsTrace.Exception(thrdEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": {0}", ex.Message), ex)
            End Try
            ' Return happens inside the trace Using, after the connection Using has already closed
            ' and disposed the connection, so the caller gets a disconnected DataSet.
            Return ds
        End Using
    End Function ' End GetDataSetLikeSort


#End Region

End Class ' End Class clsDbPRODUCT
