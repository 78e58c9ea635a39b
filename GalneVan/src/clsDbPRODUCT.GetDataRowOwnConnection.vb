' Reads and updates rows of the PRODUCT table through SqlClient. Each reader opens its own
' connection from g_strConnectionString and runs a SELECT with the same fixed column list. It
' fills a clsDtPRODUCT and returns either that table or its first row cast to clsDrPRODUCT, and
' Nothing when no row comes back. Update instead runs on a connection and transaction that the
' caller supplies. Filter and SET clauses are built from the names of the caller's SqlParameters,
' so each name after its @ must be a PRODUCT column. Every method hands failures to its
' TraceObject, rethrows thread aborts unchanged and wraps any other exception in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

#Region "Database Methods"

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal strfldProductCode As String, _
                             ParamArray aspParams() As SqlParameter)

        ' The tracer is disposed when the method leaves, whether it returns or throws. Before
        ' either exception is rethrown, the catch blocks below hand it to poTracer.Exception.
        Using poTracer As New TraceObject
            Try
                Dim strSQL As String
                ' Collects one "column = placeholder" clause per caller parameter, in the order
                ' the parameters were passed.
                Dim astrUpdates As New List(Of String)
                For Each p As SqlParameter In aspParams
                    ' Each parameter name must start with @. A name that does not raises an
                    ' ApplicationException inside the Try, so the caller receives it wrapped by
                    ' the general catch below. Its text then follows the Update prefix, for
                    ' example "clsDbPRODUCT.Update: Error updating record in table "PRODUCT":
                    ' Parameter name missing leading '@'. Parameter: fldProductPrice".
                    If Not p.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' Only leading @ characters are removed to form the bracketed column name, and
                    ' the full name stays as the value placeholder. Two parameters
                    ' @fldProductPrice and @fldProductActive join to [fldProductPrice] =
                    ' @fldProductPrice, [fldProductActive] = @fldProductActive.
                    astrUpdates.Add("[" & p.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & p.ParameterName)
                Next

                ' The key placeholder @fldProductCode is fixed in the WHERE text and is added to
                ' the command separately below, so it does not come from aspParams.
                strSQL = "UPDATE [PRODUCT] SET " & String.Join(", ", astrUpdates.ToArray) & _
                         " WHERE [fldProductCode] = @fldProductCode"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is measured in seconds. A statement that runs or waits on
                    ' locks for more than five seconds ends in a SqlException, which reaches the
                    ' caller wrapped by the general catch.
                    scmCommand.CommandTimeout = 5
                    ' The key is sent as VarChar with the value of strfldProductCode. It is added
                    ' before the caller's parameters, but SqlClient binds parameters by name, so
                    ' this order does not affect the statement.
                    scmCommand.Parameters.Add("@fldProductCode", Data.SqlDbType.VarChar).Value = strfldProductCode
                    ' AddRange attaches the caller's SqlParameter objects themselves to this
                    ' command rather than copies of them. An ADO.NET parameter object can belong
                    ' to only one parameter collection at a time, which matters if the same
                    ' objects are also handed to another command.
                    scmCommand.Parameters.AddRange(aspParams)
                    ' The affected-row count is discarded. A product code that matches no row
                    ' therefore completes without error and changes nothing.
                    scmCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as is, so callers still see its own type.
                ' This catch must stay ahead of the general one, because the first matching Catch
                ' wins and the general one would otherwise wrap it.
                poTracer.Exception(ex)
                Throw
            Catch ex As Exception
                poTracer.Exception(ex)
                ' Any other failure ends here and is rethrown as an ApplicationException with the
                ' original kept as InnerException. This covers the missing-@ check above, a
                ' connection that is not open, and a SQL error such as an unknown column name.
                Throw New ApplicationException("clsDbPRODUCT.Update: Error updating record in table ""PRODUCT"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Returns the first row of the whole PRODUCT table, or Nothing when the table is empty. The
    ''' SELECT has no WHERE or ORDER BY, so SQL Server decides which row comes first and this query
    ''' does not fix it. A call written with no arguments binds to this overload rather than to the
    ''' ParamArray one.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPRODUCT

        Using poTracer As New TraceObject
            ' poProductRow starts as Nothing and is set only when the fill yields at least one
            ' row. That initial Nothing is what the caller gets for an empty result.
            Dim poProductRow As clsDrPRODUCT = Nothing

            Try
                ' The same column list is written out in each of the six SELECT statements in this
                ' file. The adapter fills clsDtPRODUCT columns by matching result column names, so
                ' adding or renaming a table column means changing every one of these lists.
                Const strSQL As String = _
                    "SELECT [fldProductCode], " & _
                    "[fldProductEANBarcode], " & _
                    "[fldProductGeneralStatement], " & _
                    "[fldProductDescription], " & _
                    "[fldProductFixWeight], " & _
                    "[fldProductMinWeight], " & _
                    "[fldProductMaxWeight], " & _
                    "[fldProductMSAGrade], " & _
                    "[fldProductHungStyle], " & _
                    "[fldMSAGrillGradeID], " & _
                    "[fldMSACornGradeID], " & _
                    "[fldMSARoastGradeID], " & _
                    "[fldMSAStirFryGradeID], " & _
                    "[fldMSASlowCookGradeID], " & _
                    "[fldMSAThinSliceGradeID], " & _
                    "[fldProductActive], " & _
                    "[fldProductEnterPieces], " & _
                    "[fldProductPrice], " & _
                    "[fldProductUseExpiry], " & _
                    "[fldProductTareWeight], " & _
                    "[fldProductTypeID], " & _
                    "[fldProductTax], " & _
                    "[fldProductWeightBase], " & _
                    "[fldSpecieCode], " & _
                    "[fldProductPackage], " & _
                    "[fldProductGrade], " & _
                    "[fldProductAccountingCode], " & _
                    "[fldProductMinLevel], " & _
                    "[fldProductValue], " & _
                    "[fldProductLevel], " & _
                    "[fldProductPieces], " & _
                    "[fldProductLevelWeight], " & _
                    "[fldProductMaxLevel2], " & _
                    "[fldProductLastWarning], " & _
                    "[fldProductTriger], " & _
                    "[fldProductNonInventory], " & _
                    "[fldProductLastPrint], " & _
                    "[fldProductLevelDays2], " & _
                    "[fldProductLevelDays], " & _
                    "[fldProductMaxLevel], " & _
                    "[fldProductMinLevel2], " & _
                    "[fldProductCounter], " & _
                    "[fldProductShelfSize], " & _
                    "[fldProductPicked], " & _
                    "[fldProductLocationID], " & _
                    "[fldProductCustCode], " & _
                    "[fldProductPackets], " & _
                    "[fldProductPacked], " & _
                    "[fldProductNutritionAllergens], " & _
                    "[fldProductNutritionIngredients], " & _
                    "[fldProductNutritionPotassium], " & _
                    "[fldProductNutritionSodium], " & _
                    "[fldProductNutritionSugars], " & _
                    "[fldProductNutritionCarbTotal], " & _
                    "[fldProductNutritionFat], " & _
                    "[fldProductNutritionProtein], " & _
                    "[fldProductNutritionEnergy], " & _
                    "[fldProductNutritionSize], " & _
                    "[fldProductNutritionServes], " & _
                    "[fldProductCategoryID], " & _
                    "[fldProductNutritionFatTotal], " & _
                    "[fldProductCustom3], " & _
                    "[fldProductCustom2], " & _
                    "[fldProductCustom1], " & _
                    "[fldProductCustomText2], " & _
                    "[fldProductCustomText1], " & _
                    "[fldProductPackedWeight], " & _
                    "[fldPriceRetailCost], " & _
                    "[fldPriceRetailPrice1], " & _
                    "[fldPriceRetailPrice2], " & _
                    "[fldPriceRetailPrice3], " & _
                    "[fldPriceRetailPrice4], " & _
                    "[fldPriceRetailPrice5], " & _
                    "[fldPriceRetailPrice6], " & _
                    "[fldProductRetailReadyDescription], " & _
                    "[fldProductRetailReadyPackage], " & _
                    "[fldProductPickedTarget], " & _
                    "[fldProductPickedTargetWeight], " & _
                    "[fldProductRetailReadyFixWeight], " & _
                    "[fldProductPiecesDependent], " & _
                    "[fldPriceRetailPrice7], " & _
                    "[fldPriceRetailPrice8], " & _
                    "[fldPriceRetailPrice9], " & _
                    "[fldPriceRetailPrice10], " & _
                    "[fldProductHideReplenishment], " & _
                    "[fldProductWarningDays], " & _
                    "[fldProductFrozen], " & _
                    "[fldProductExport], " & _
                    "[fldMSAShabuShabuGradeID], " & _
                    "[fldMSAYakinikuGradeID], " & _
                    "[ProductIsSynch], " & _
                    "[ProductLabel], " & _
                    "[ProductMinPrice], " & _
                    "[ProductPrice2], " & _
                    "[fldProductCustom4], " & _
                    "[fldProductCustom5], " & _
                    "[ProductPosForeColor], " & _
                    "[ProductPosBackColor], " & _
                    "[ProductPosSortOrder] " & _
                    "FROM [PRODUCT]"

                ' Each read uses a new connection built from g_strConnectionString. It therefore
                ' takes no part in any transaction a caller holds on another connection, such as
                ' the one passed to Update.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before Fill, so the adapter uses it as it is and
                    ' leaves it open. The Close and the end of the Using block below then release
                    ' it.
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        ' As in Update, a query that takes more than five seconds ends in a
                        ' SqlException.
                        scmCommand.CommandTimeout = 5
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            Using dtPRODUCT As New clsDtPRODUCT
                                ' Fill runs the query and adds every returned row to the typed
                                ' table, even though only the first row is kept.
                                sdaAdapter.Fill(dtPRODUCT)
                                ' The cast relies on clsDtPRODUCT creating its rows as
                                ' clsDrPRODUCT. The row is captured before the table's Using block
                                ' ends and becomes the return value.
                                If dtPRODUCT.Rows.Count > 0 Then _
                                    poProductRow = CType(dtPRODUCT.Rows(0), clsDrPRODUCT)
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts keep their type here too, ahead of the general wrap below.
                poTracer.Exception(ex)
                Throw
            Catch ex As Exception
                poTracer.Exception(ex)
                ' An empty result is not an error and never reaches this point. Only connection,
                ' command or fill failures do, and they come back wrapped with the original
                ' exception as InnerException.
                Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            ' Reached only when no exception escaped, and returns either the first row or Nothing.
            Return poProductRow
        End Using

    End Function

    ''' <summary>
    ''' Returns the first PRODUCT row that matches every given parameter, each compared for equality
    ''' with the column of the same name. A call with a single String argument binds to the
    ''' product-code overload instead, because a String cannot convert to SqlParameter. An empty
    ''' array passed explicitly reaches this overload and omits the WHERE clause, which makes it
    ''' behave like the parameterless read.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPRODUCT

        Using poTracer As New TraceObject
            Dim poProductRow As clsDrPRODUCT = Nothing

            Try

                ' Starts as the fixed SELECT and gains a WHERE clause only when at least one
                ' parameter is given.
                Dim strSQL As String

                Const strFixedPart As String = _
                    "SELECT [fldProductCode], " & _
                    "[fldProductEANBarcode], " & _
                    "[fldProductGeneralStatement], " & _
                    "[fldProductDescription], " & _
                    "[fldProductFixWeight], " & _
                    "[fldProductMinWeight], " & _
                    "[fldProductMaxWeight], " & _
                    "[fldProductMSAGrade], " & _
                    "[fldProductHungStyle], " & _
                    "[fldMSAGrillGradeID], " & _
                    "[fldMSACornGradeID], " & _
                    "[fldMSARoastGradeID], " & _
                    "[fldMSAStirFryGradeID], " & _
                    "[fldMSASlowCookGradeID], " & _
                    "[fldMSAThinSliceGradeID], " & _
                    "[fldProductActive], " & _
                    "[fldProductEnterPieces], " & _
                    "[fldProductPrice], " & _
                    "[fldProductUseExpiry], " & _
                    "[fldProductTareWeight], " & _
                    "[fldProductTypeID], " & _
                    "[fldProductTax], " & _
                    "[fldProductWeightBase], " & _
                    "[fldSpecieCode], " & _
                    "[fldProductPackage], " & _
                    "[fldProductGrade], " & _
                    "[fldProductAccountingCode], " & _
                    "[fldProductMinLevel], " & _
                    "[fldProductValue], " & _
                    "[fldProductLevel], " & _
                    "[fldProductPieces], " & _
                    "[fldProductLevelWeight], " & _
                    "[fldProductMaxLevel2], " & _
                    "[fldProductLastWarning], " & _
                    "[fldProductTriger], " & _
                    "[fldProductNonInventory], " & _
                    "[fldProductLastPrint], " & _
                    "[fldProductLevelDays2], " & _
                    "[fldProductLevelDays], " & _
                    "[fldProductMaxLevel], " & _
                    "[fldProductMinLevel2], " & _
                    "[fldProductCounter], " & _
                    "[fldProductShelfSize], " & _
                    "[fldProductPicked], " & _
                    "[fldProductLocationID], " & _
                    "[fldProductCustCode], " & _
                    "[fldProductPackets], " & _
                    "[fldProductPacked], " & _
                    "[fldProductNutritionAllergens], " & _
                    "[fldProductNutritionIngredients], " & _
                    "[fldProductNutritionPotassium], " & _
                    "[fldProductNutritionSodium], " & _
                    "[fldProductNutritionSugars], " & _
                    "[fldProductNutritionCarbTotal], " & _
                    "[fldProductNutritionFat], " & _
                    "[fldProductNutritionProtein], " & _
                    "[fldProductNutritionEnergy], " & _
                    "[fldProductNutritionSize], " & _
                    "[fldProductNutritionServes], " & _
                    "[fldProductCategoryID], " & _
                    "[fldProductNutritionFatTotal], " & _
                    "[fldProductCustom3], " & _
                    "[fldProductCustom2], " & _
                    "[fldProductCustom1], " & _
                    "[fldProductCustomText2], " & _
                    "[fldProductCustomText1], " & _
                    "[fldProductPackedWeight], " & _
                    "[fldPriceRetailCost], " & _
                    "[fldPriceRetailPrice1], " & _
                    "[fldPriceRetailPrice2], " & _
                    "[fldPriceRetailPrice3], " & _
                    "[fldPriceRetailPrice4], " & _
                    "[fldPriceRetailPrice5], " & _
                    "[fldPriceRetailPrice6], " & _
                    "[fldProductRetailReadyDescription], " & _
                    "[fldProductRetailReadyPackage], " & _
                    "[fldProductPickedTarget], " & _
                    "[fldProductPickedTargetWeight], " & _
                    "[fldProductRetailReadyFixWeight], " & _
                    "[fldProductPiecesDependent], " & _
                    "[fldPriceRetailPrice7], " & _
                    "[fldPriceRetailPrice8], " & _
                    "[fldPriceRetailPrice9], " & _
                    "[fldPriceRetailPrice10], " & _
                    "[fldProductHideReplenishment], " & _
                    "[fldProductWarningDays], " & _
                    "[fldProductFrozen], " & _
                    "[fldProductExport], " & _
                    "[fldMSAShabuShabuGradeID], " & _
                    "[fldMSAYakinikuGradeID], " & _
                    "[ProductIsSynch], " & _
                    "[ProductLabel], " & _
                    "[ProductMinPrice], " & _
                    "[ProductPrice2], " & _
                    "[fldProductCustom4], " & _
                    "[fldProductCustom5], " & _
                    "[ProductPosForeColor], " & _
                    "[ProductPosBackColor], " & _
                    "[ProductPosSortOrder] " & _
                    "FROM [PRODUCT]"
                ' The fixed text ends at FROM [PRODUCT] with no trailing space, and the WHERE part
                ' added below begins with its own leading space.
                strSQL = strFixedPart

                Dim astrWheres As New List(Of String)
                ' Parameters are checked in order. The first one without a leading @ stops the
                ' call before any connection is opened.
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' Trim strips @ from both ends of the name to form the column, so
                    ' @fldProductActive gives [fldProductActive] = @fldProductActive.
                    astrWheres.Add("[" & p.ParameterName.Trim(New Char() {"@"c}) & "] = " & p.ParameterName)
                Next
                ' Conditions are joined with AND, so a row must satisfy all of them. For example,
                ' @fldProductActive with True and @fldProductTypeID with 3 give WHERE
                ' [fldProductActive] = @fldProductActive AND [fldProductTypeID] =
                ' @fldProductTypeID.
                If astrWheres.Count > 0 Then _
                    strSQL = strSQL & " WHERE " & Join(astrWheres.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        ' The caller's parameter objects are attached directly and supply both the
                        ' values and the placeholder names used in the WHERE text. Their SQL types
                        ' come from how the caller built them.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            Using dtPRODUCT As New clsDtPRODUCT
                                sdaAdapter.Fill(dtPRODUCT)
                                ' When several rows match, only the first is returned, and no
                                ' ORDER BY fixes which one that is.
                                If dtPRODUCT.Rows.Count > 0 Then _
                                    poProductRow = CType(dtPRODUCT.Rows(0), clsDrPRODUCT)
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                poTracer.Exception(ex)
                Throw
            Catch ex As Exception
                poTracer.Exception(ex)
                ' The missing-@ ApplicationException is wrapped here as well, so its text appears
                ' after the GetDataRow prefix.
                Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            Return poProductRow
        End Using

    End Function

    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPRODUCT

        Using poTracer As New TraceObject
            Dim poProductRow As clsDrPRODUCT = Nothing

            Try

                ' Built the same way as in the ParamArray GetDataRow: the fixed SELECT, plus an
                ' AND-joined WHERE clause when parameters are given.
                Dim strSQL As String

                Const strFixedPart As String = _
                    "SELECT [fldProductCode], " & _
                    "[fldProductEANBarcode], " & _
                    "[fldProductGeneralStatement], " & _
                    "[fldProductDescription], " & _
                    "[fldProductFixWeight], " & _
                    "[fldProductMinWeight], " & _
                    "[fldProductMaxWeight], " & _
                    "[fldProductMSAGrade], " & _
                    "[fldProductHungStyle], " & _
                    "[fldMSAGrillGradeID], " & _
                    "[fldMSACornGradeID], " & _
                    "[fldMSARoastGradeID], " & _
                    "[fldMSAStirFryGradeID], " & _
                    "[fldMSASlowCookGradeID], " & _
                    "[fldMSAThinSliceGradeID], " & _
                    "[fldProductActive], " & _
                    "[fldProductEnterPieces], " & _
                    "[fldProductPrice], " & _
                    "[fldProductUseExpiry], " & _
                    "[fldProductTareWeight], " & _
                    "[fldProductTypeID], " & _
                    "[fldProductTax], " & _
                    "[fldProductWeightBase], " & _
                    "[fldSpecieCode], " & _
                    "[fldProductPackage], " & _
                    "[fldProductGrade], " & _
                    "[fldProductAccountingCode], " & _
                    "[fldProductMinLevel], " & _
                    "[fldProductValue], " & _
                    "[fldProductLevel], " & _
                    "[fldProductPieces], " & _
                    "[fldProductLevelWeight], " & _
                    "[fldProductMaxLevel2], " & _
                    "[fldProductLastWarning], " & _
                    "[fldProductTriger], " & _
                    "[fldProductNonInventory], " & _
                    "[fldProductLastPrint], " & _
                    "[fldProductLevelDays2], " & _
                    "[fldProductLevelDays], " & _
                    "[fldProductMaxLevel], " & _
                    "[fldProductMinLevel2], " & _
                    "[fldProductCounter], " & _
                    "[fldProductShelfSize], " & _
                    "[fldProductPicked], " & _
                    "[fldProductLocationID], " & _
                    "[fldProductCustCode], " & _
                    "[fldProductPackets], " & _
                    "[fldProductPacked], " & _
                    "[fldProductNutritionAllergens], " & _
                    "[fldProductNutritionIngredients], " & _
                    "[fldProductNutritionPotassium], " & _
                    "[fldProductNutritionSodium], " & _
                    "[fldProductNutritionSugars], " & _
                    "[fldProductNutritionCarbTotal], " & _
                    "[fldProductNutritionFat], " & _
                    "[fldProductNutritionProtein], " & _
                    "[fldProductNutritionEnergy], " & _
                    "[fldProductNutritionSize], " & _
                    "[fldProductNutritionServes], " & _
                    "[fldProductCategoryID], " & _
                    "[fldProductNutritionFatTotal], " & _
                    "[fldProductCustom3], " & _
                    "[fldProductCustom2], " & _
                    "[fldProductCustom1], " & _
                    "[fldProductCustomText2], " & _
                    "[fldProductCustomText1], " & _
                    "[fldProductPackedWeight], " & _
                    "[fldPriceRetailCost], " & _
                    "[fldPriceRetailPrice1], " & _
                    "[fldPriceRetailPrice2], " & _
                    "[fldPriceRetailPrice3], " & _
                    "[fldPriceRetailPrice4], " & _
                    "[fldPriceRetailPrice5], " & _
                    "[fldPriceRetailPrice6], " & _
                    "[fldProductRetailReadyDescription], " & _
                    "[fldProductRetailReadyPackage], " & _
                    "[fldProductPickedTarget], " & _
                    "[fldProductPickedTargetWeight], " & _
                    "[fldProductRetailReadyFixWeight], " & _
                    "[fldProductPiecesDependent], " & _
                    "[fldPriceRetailPrice7], " & _
                    "[fldPriceRetailPrice8], " & _
                    "[fldPriceRetailPrice9], " & _
                    "[fldPriceRetailPrice10], " & _
                    "[fldProductHideReplenishment], " & _
                    "[fldProductWarningDays], " & _
                    "[fldProductFrozen], " & _
                    "[fldProductExport], " & _
                    "[fldMSAShabuShabuGradeID], " & _
                    "[fldMSAYakinikuGradeID], " & _
                    "[ProductIsSynch], " & _
                    "[ProductLabel], " & _
                    "[ProductMinPrice], " & _
                    "[ProductPrice2], " & _
                    "[fldProductCustom4], " & _
                    "[fldProductCustom5], " & _
                    "[ProductPosForeColor], " & _
                    "[ProductPosBackColor], " & _
                    "[ProductPosSortOrder] " & _
                    "FROM [PRODUCT]"
                strSQL = strFixedPart

                Dim astrWheres As New List(Of String)
                ' Same leading-@ rule as the other builders; a failure here is wrapped by the
                ' general catch and no connection is opened.
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' The branch depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A Nothing or DBNull value is not a String and takes the equality
                    ' branch, and so does a Char value.
                    If TypeOf p.Value Is String Then
                        astrWheres.Add("[" & p.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & p.ParameterName)
                    Else
                        astrWheres.Add("[" & p.ParameterName.Trim(New Char() {"@"c}) & "] = " & p.ParameterName)
                    End If
                Next
                ' LIKE and equality conditions are all joined with AND. With no parameters the
                ' query covers the whole table and returns its first row.
                If astrWheres.Count > 0 Then _
                    strSQL = strSQL & " WHERE " & Join(astrWheres.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        ' Placeholders in the WHERE text match these parameter names exactly,
                        ' since both come from the same ParameterName values.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            Using dtPRODUCT As New clsDtPRODUCT
                                sdaAdapter.Fill(dtPRODUCT)
                                ' Only the first of possibly many pattern matches is kept, and no
                                ' ORDER BY fixes which one that is.
                                If dtPRODUCT.Rows.Count > 0 Then _
                                    poProductRow = CType(dtPRODUCT.Rows(0), clsDrPRODUCT)
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                poTracer.Exception(ex)
                Throw
            Catch ex As Exception
                poTracer.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            Return poProductRow
        End Using

    End Function

    ''' <summary>
    ''' Looks up one product by its code and returns that row, or Nothing when no product has that
    ''' code. Unlike Update, which declares the key as VarChar, this method adds it with
    ''' AddWithValue, which infers NVarChar from a .NET String.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal strfldProductCode As String) As clsDrPRODUCT

        Using poTracer As New TraceObject
            Dim poProductRow As clsDrPRODUCT = Nothing

            Try
                ' Here the WHERE clause is part of the constant, so the statement text is the same
                ' on every call and only the parameter value changes.
                Const strSQL As String = _
                    "SELECT [fldProductCode], " & _
                    "[fldProductEANBarcode], " & _
                    "[fldProductGeneralStatement], " & _
                    "[fldProductDescription], " & _
                    "[fldProductFixWeight], " & _
                    "[fldProductMinWeight], " & _
                    "[fldProductMaxWeight], " & _
                    "[fldProductMSAGrade], " & _
                    "[fldProductHungStyle], " & _
                    "[fldMSAGrillGradeID], " & _
                    "[fldMSACornGradeID], " & _
                    "[fldMSARoastGradeID], " & _
                    "[fldMSAStirFryGradeID], " & _
                    "[fldMSASlowCookGradeID], " & _
                    "[fldMSAThinSliceGradeID], " & _
                    "[fldProductActive], " & _
                    "[fldProductEnterPieces], " & _
                    "[fldProductPrice], " & _
                    "[fldProductUseExpiry], " & _
                    "[fldProductTareWeight], " & _
                    "[fldProductTypeID], " & _
                    "[fldProductTax], " & _
                    "[fldProductWeightBase], " & _
                    "[fldSpecieCode], " & _
                    "[fldProductPackage], " & _
                    "[fldProductGrade], " & _
                    "[fldProductAccountingCode], " & _
                    "[fldProductMinLevel], " & _
                    "[fldProductValue], " & _
                    "[fldProductLevel], " & _
                    "[fldProductPieces], " & _
                    "[fldProductLevelWeight], " & _
                    "[fldProductMaxLevel2], " & _
                    "[fldProductLastWarning], " & _
                    "[fldProductTriger], " & _
                    "[fldProductNonInventory], " & _
                    "[fldProductLastPrint], " & _
                    "[fldProductLevelDays2], " & _
                    "[fldProductLevelDays], " & _
                    "[fldProductMaxLevel], " & _
                    "[fldProductMinLevel2], " & _
                    "[fldProductCounter], " & _
                    "[fldProductShelfSize], " & _
                    "[fldProductPicked], " & _
                    "[fldProductLocationID], " & _
                    "[fldProductCustCode], " & _
                    "[fldProductPackets], " & _
                    "[fldProductPacked], " & _
                    "[fldProductNutritionAllergens], " & _
                    "[fldProductNutritionIngredients], " & _
                    "[fldProductNutritionPotassium], " & _
                    "[fldProductNutritionSodium], " & _
                    "[fldProductNutritionSugars], " & _
                    "[fldProductNutritionCarbTotal], " & _
                    "[fldProductNutritionFat], " & _
                    "[fldProductNutritionProtein], " & _
                    "[fldProductNutritionEnergy], " & _
                    "[fldProductNutritionSize], " & _
                    "[fldProductNutritionServes], " & _
                    "[fldProductCategoryID], " & _
                    "[fldProductNutritionFatTotal], " & _
                    "[fldProductCustom3], " & _
                    "[fldProductCustom2], " & _
                    "[fldProductCustom1], " & _
                    "[fldProductCustomText2], " & _
                    "[fldProductCustomText1], " & _
                    "[fldProductPackedWeight], " & _
                    "[fldPriceRetailCost], " & _
                    "[fldPriceRetailPrice1], " & _
                    "[fldPriceRetailPrice2], " & _
                    "[fldPriceRetailPrice3], " & _
                    "[fldPriceRetailPrice4], " & _
                    "[fldPriceRetailPrice5], " & _
                    "[fldPriceRetailPrice6], " & _
                    "[fldProductRetailReadyDescription], " & _
                    "[fldProductRetailReadyPackage], " & _
                    "[fldProductPickedTarget], " & _
                    "[fldProductPickedTargetWeight], " & _
                    "[fldProductRetailReadyFixWeight], " & _
                    "[fldProductPiecesDependent], " & _
                    "[fldPriceRetailPrice7], " & _
                    "[fldPriceRetailPrice8], " & _
                    "[fldPriceRetailPrice9], " & _
                    "[fldPriceRetailPrice10], " & _
                    "[fldProductHideReplenishment], " & _
                    "[fldProductWarningDays], " & _
                    "[fldProductFrozen], " & _
                    "[fldProductExport], " & _
                    "[fldMSAShabuShabuGradeID], " & _
                    "[fldMSAYakinikuGradeID], " & _
                    "[ProductIsSynch], " & _
                    "[ProductLabel], " & _
                    "[ProductMinPrice], " & _
                    "[ProductPrice2], " & _
                    "[fldProductCustom4], " & _
                    "[fldProductCustom5], " & _
                    "[ProductPosForeColor], " & _
                    "[ProductPosBackColor], " & _
                    "[ProductPosSortOrder] " & _
                    "FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        ' A Nothing code is not converted to DBNull. SqlClient then reports
                        ' @fldProductCode as not supplied, and the call ends in the wrapped
                        ' ApplicationException.
                        scmCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            Using dtPRODUCT As New clsDtPRODUCT
                                sdaAdapter.Fill(dtPRODUCT)
                                ' Codes are compared with =, so how many rows match depends on the
                                ' table's data; only the first row is returned.
                                If dtPRODUCT.Rows.Count > 0 Then _
                                    poProductRow = CType(dtPRODUCT.Rows(0), clsDrPRODUCT)
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                poTracer.Exception(ex)
                Throw
            Catch ex As Exception
                poTracer.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            Return poProductRow
        End Using

    End Function

    ''' <summary>
    ''' Returns every PRODUCT row in a new clsDtPRODUCT. A table with no rows gives an empty table
    ''' rather than Nothing. The table is created here and not disposed, so the caller owns it and
    ''' is responsible for disposing it.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPRODUCT

        Using poTracer As New TraceObject
            ' Left unassigned on purpose. The Return below is reached only after the fill has
            ' assigned it, because every failure leaves through a Throw.
            Dim poProductTable As clsDtPRODUCT

            Try

                Const strSQL As String = _
                    "SELECT [fldProductCode], " & _
                    "[fldProductEANBarcode], " & _
                    "[fldProductGeneralStatement], " & _
                    "[fldProductDescription], " & _
                    "[fldProductFixWeight], " & _
                    "[fldProductMinWeight], " & _
                    "[fldProductMaxWeight], " & _
                    "[fldProductMSAGrade], " & _
                    "[fldProductHungStyle], " & _
                    "[fldMSAGrillGradeID], " & _
                    "[fldMSACornGradeID], " & _
                    "[fldMSARoastGradeID], " & _
                    "[fldMSAStirFryGradeID], " & _
                    "[fldMSASlowCookGradeID], " & _
                    "[fldMSAThinSliceGradeID], " & _
                    "[fldProductActive], " & _
                    "[fldProductEnterPieces], " & _
                    "[fldProductPrice], " & _
                    "[fldProductUseExpiry], " & _
                    "[fldProductTareWeight], " & _
                    "[fldProductTypeID], " & _
                    "[fldProductTax], " & _
                    "[fldProductWeightBase], " & _
                    "[fldSpecieCode], " & _
                    "[fldProductPackage], " & _
                    "[fldProductGrade], " & _
                    "[fldProductAccountingCode], " & _
                    "[fldProductMinLevel], " & _
                    "[fldProductValue], " & _
                    "[fldProductLevel], " & _
                    "[fldProductPieces], " & _
                    "[fldProductLevelWeight], " & _
                    "[fldProductMaxLevel2], " & _
                    "[fldProductLastWarning], " & _
                    "[fldProductTriger], " & _
                    "[fldProductNonInventory], " & _
                    "[fldProductLastPrint], " & _
                    "[fldProductLevelDays2], " & _
                    "[fldProductLevelDays], " & _
                    "[fldProductMaxLevel], " & _
                    "[fldProductMinLevel2], " & _
                    "[fldProductCounter], " & _
                    "[fldProductShelfSize], " & _
                    "[fldProductPicked], " & _
                    "[fldProductLocationID], " & _
                    "[fldProductCustCode], " & _
                    "[fldProductPackets], " & _
                    "[fldProductPacked], " & _
                    "[fldProductNutritionAllergens], " & _
                    "[fldProductNutritionIngredients], " & _
                    "[fldProductNutritionPotassium], " & _
                    "[fldProductNutritionSodium], " & _
                    "[fldProductNutritionSugars], " & _
                    "[fldProductNutritionCarbTotal], " & _
                    "[fldProductNutritionFat], " & _
                    "[fldProductNutritionProtein], " & _
                    "[fldProductNutritionEnergy], " & _
                    "[fldProductNutritionSize], " & _
                    "[fldProductNutritionServes], " & _
                    "[fldProductCategoryID], " & _
                    "[fldProductNutritionFatTotal], " & _
                    "[fldProductCustom3], " & _
                    "[fldProductCustom2], " & _
                    "[fldProductCustom1], " & _
                    "[fldProductCustomText2], " & _
                    "[fldProductCustomText1], " & _
                    "[fldProductPackedWeight], " & _
                    "[fldPriceRetailCost], " & _
                    "[fldPriceRetailPrice1], " & _
                    "[fldPriceRetailPrice2], " & _
                    "[fldPriceRetailPrice3], " & _
                    "[fldPriceRetailPrice4], " & _
                    "[fldPriceRetailPrice5], " & _
                    "[fldPriceRetailPrice6], " & _
                    "[fldProductRetailReadyDescription], " & _
                    "[fldProductRetailReadyPackage], " & _
                    "[fldProductPickedTarget], " & _
                    "[fldProductPickedTargetWeight], " & _
                    "[fldProductRetailReadyFixWeight], " & _
                    "[fldProductPiecesDependent], " & _
                    "[fldPriceRetailPrice7], " & _
                    "[fldPriceRetailPrice8], " & _
                    "[fldPriceRetailPrice9], " & _
                    "[fldPriceRetailPrice10], " & _
                    "[fldProductHideReplenishment], " & _
                    "[fldProductWarningDays], " & _
                    "[fldProductFrozen], " & _
                    "[fldProductExport], " & _
                    "[fldMSAShabuShabuGradeID], " & _
                    "[fldMSAYakinikuGradeID], " & _
                    "[ProductIsSynch], " & _
                    "[ProductLabel], " & _
                    "[ProductMinPrice], " & _
                    "[ProductPrice2], " & _
                    "[fldProductCustom4], " & _
                    "[fldProductCustom5], " & _
                    "[ProductPosForeColor], " & _
                    "[ProductPosBackColor], " & _
                    "[ProductPosSortOrder] " & _
                    "FROM [PRODUCT]"

                ' As in the single-row reads, this connection is separate from any caller's and is
                ' closed before the method returns.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            ' The table is created inside the adapter block and outlives it. Only
                            ' the adapter, the command and the connection are disposed here.
                            poProductTable = New clsDtPRODUCT
                            ' No row order is requested, so callers should not rely on the order
                            ' of rows in the returned table.
                            sdaAdapter.Fill(poProductTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                poTracer.Exception(ex)
                Throw
            Catch ex As Exception
                poTracer.Exception(ex)
                ' Any failure, including a timeout after five seconds, reaches the caller as this
                ' ApplicationException, and no partly filled table is returned.
                Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            Return poProductTable
        End Using

    End Function


    ''' <summary>
    ''' Returns every PRODUCT row like GetDataTable, but with strOrderBy placed after ORDER BY so
    ''' SQL Server returns the rows in that order. For example, fldProductDescription DESC, if
    ''' g_strOrderByListPattern accepts it, gives a statement ending in FROM [PRODUCT] ORDER BY
    ''' fldProductDescription DESC. The new table belongs to the caller.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPRODUCT
        Using poTracer As New TraceObject
            ' Assigned only by the fill below. Every failure path throws, so the Return never sees
            ' it unassigned.
            Dim poProductTable As clsDtPRODUCT

            Try

                ' strOrderBy goes into the statement as raw SQL text, so it may hold only column
                ' names and sort directions. Any other text, such as a quote, a semicolon, a
                ' comment opener or a further word, is refused here. The ArgumentException is
                ' raised inside the Try, so it reaches the caller wrapped in the
                ' ApplicationException below.
                If strOrderBy IsNot Nothing AndAlso _
                   Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then _
                    Throw New ArgumentException("Invalid sort expression.", "strOrderBy")

                ' strOrderBy is joined to the text only after the pattern check above. A Nothing
                ' value skips that check and is joined as an empty string.
                Dim strSQL As String = _
                    "SELECT [fldProductCode], " & _
                    "[fldProductEANBarcode], " & _
                    "[fldProductGeneralStatement], " & _
                    "[fldProductDescription], " & _
                    "[fldProductFixWeight], " & _
                    "[fldProductMinWeight], " & _
                    "[fldProductMaxWeight], " & _
                    "[fldProductMSAGrade], " & _
                    "[fldProductHungStyle], " & _
                    "[fldMSAGrillGradeID], " & _
                    "[fldMSACornGradeID], " & _
                    "[fldMSARoastGradeID], " & _
                    "[fldMSAStirFryGradeID], " & _
                    "[fldMSASlowCookGradeID], " & _
                    "[fldMSAThinSliceGradeID], " & _
                    "[fldProductActive], " & _
                    "[fldProductEnterPieces], " & _
                    "[fldProductPrice], " & _
                    "[fldProductUseExpiry], " & _
                    "[fldProductTareWeight], " & _
                    "[fldProductTypeID], " & _
                    "[fldProductTax], " & _
                    "[fldProductWeightBase], " & _
                    "[fldSpecieCode], " & _
                    "[fldProductPackage], " & _
                    "[fldProductGrade], " & _
                    "[fldProductAccountingCode], " & _
                    "[fldProductMinLevel], " & _
                    "[fldProductValue], " & _
                    "[fldProductLevel], " & _
                    "[fldProductPieces], " & _
                    "[fldProductLevelWeight], " & _
                    "[fldProductMaxLevel2], " & _
                    "[fldProductLastWarning], " & _
                    "[fldProductTriger], " & _
                    "[fldProductNonInventory], " & _
                    "[fldProductLastPrint], " & _
                    "[fldProductLevelDays2], " & _
                    "[fldProductLevelDays], " & _
                    "[fldProductMaxLevel], " & _
                    "[fldProductMinLevel2], " & _
                    "[fldProductCounter], " & _
                    "[fldProductShelfSize], " & _
                    "[fldProductPicked], " & _
                    "[fldProductLocationID], " & _
                    "[fldProductCustCode], " & _
                    "[fldProductPackets], " & _
                    "[fldProductPacked], " & _
                    "[fldProductNutritionAllergens], " & _
                    "[fldProductNutritionIngredients], " & _
                    "[fldProductNutritionPotassium], " & _
                    "[fldProductNutritionSodium], " & _
                    "[fldProductNutritionSugars], " & _
                    "[fldProductNutritionCarbTotal], " & _
                    "[fldProductNutritionFat], " & _
                    "[fldProductNutritionProtein], " & _
                    "[fldProductNutritionEnergy], " & _
                    "[fldProductNutritionSize], " & _
                    "[fldProductNutritionServes], " & _
                    "[fldProductCategoryID], " & _
                    "[fldProductNutritionFatTotal], " & _
                    "[fldProductCustom3], " & _
                    "[fldProductCustom2], " & _
                    "[fldProductCustom1], " & _
                    "[fldProductCustomText2], " & _
                    "[fldProductCustomText1], " & _
                    "[fldProductPackedWeight], " & _
                    "[fldPriceRetailCost], " & _
                    "[fldPriceRetailPrice1], " & _
                    "[fldPriceRetailPrice2], " & _
                    "[fldPriceRetailPrice3], " & _
                    "[fldPriceRetailPrice4], " & _
                    "[fldPriceRetailPrice5], " & _
                    "[fldPriceRetailPrice6], " & _
                    "[fldProductRetailReadyDescription], " & _
                    "[fldProductRetailReadyPackage], " & _
                    "[fldProductPickedTarget], " & _
                    "[fldProductPickedTargetWeight], " & _
                    "[fldProductRetailReadyFixWeight], " & _
                    "[fldProductPiecesDependent], " & _
                    "[fldPriceRetailPrice7], " & _
                    "[fldPriceRetailPrice8], " & _
                    "[fldPriceRetailPrice9], " & _
                    "[fldPriceRetailPrice10], " & _
                    "[fldProductHideReplenishment], " & _
                    "[fldProductWarningDays], " & _
                    "[fldProductFrozen], " & _
                    "[fldProductExport], " & _
                    "[fldMSAShabuShabuGradeID], " & _
                    "[fldMSAYakinikuGradeID], " & _
                    "[ProductIsSynch], " & _
                    "[ProductLabel], " & _
                    "[ProductMinPrice], " & _
                    "[ProductPrice2], " & _
                    "[fldProductCustom4], " & _
                    "[fldProductCustom5], " & _
                    "[ProductPosForeColor], " & _
                    "[ProductPosBackColor], " & _
                    "[ProductPosSortOrder] " & _
                    "FROM [PRODUCT] ORDER BY " & strOrderBy
                ' A separate connection from g_strConnectionString is used here too, opened before
                ' the fill and closed before the method returns.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 5
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            poProductTable = New clsDtPRODUCT
                            ' Rows are added to the table in the order they are read, which is the
                            ' order the ORDER BY produced.
                            sdaAdapter.Fill(poProductTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                poTracer.Exception(ex)
                Throw
            Catch ex As Exception
                poTracer.Exception(ex)
                ' An ArgumentException from the sort check, a SQL error from a column name the
                ' table lacks, or a timeout all reach the caller as this ApplicationException,
                ' with the original as InnerException.
                Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            ' Reached only after a successful fill, so the caller always gets a table, possibly
            ' with no rows.
            Return poProductTable
        End Using
    End Function

#End Region

End Class
