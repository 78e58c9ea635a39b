Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPRODUCT

    '''  <summary>
    '''  Fills a DataSet with all of the records in the PRODUCT table.
    '''  </summary>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        'This object will automatically log the beginning and end
        'of this routine's execution as well as how many milliseconds
        'it took to run.
        Using objTrace As New modPerformance.TraceObject

            ' Any failure inside this block reaches the caller as an ApplicationException with the
            ' original error as InnerException. Only ThreadAbortException passes through with its
            ' own type.
            Try
                'Pass SQL query, SQL connection object and SQL transaction object
                Dim strSQLQuery As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] " & _
                                                      "FROM [PRODUCT]"
                ' The transaction must belong to scConnection, or be Nothing when the connection
                ' has no pending transaction. SqlCommand will not run on a connection that has a
                ' pending transaction unless that transaction is attached.
                Using scCommand As New SqlCommand(strSQLQuery, scConnection, stTransaction)
                    ' The timeout is in seconds, so the whole unfiltered table must come back
                    ' within 5 seconds. A slower read raises a SqlException, which is repackaged
                    ' below.
                    scCommand.CommandTimeout = 5
                    ' Fill opens a closed connection and closes it again afterwards. It leaves an
                    ' already open connection open, so the caller still has to close it.
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        'Open SQL connection and add data to the specified DataSet
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCT")

                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                'log and do not handle
                objTrace.Exception(excError)
                'do not repackage as this is usually just part
                'of shutting down this thread
                Throw

            Catch excError As Exception
                ' log
                objTrace.Exception(excError)
                ' repackage
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & excError.Message, excError)

            End Try

        End Using
        
    End Sub

    '''  <summary>
    '''  Fills a DataSet with all of the records in the PRODUCT table.
    '''  </summary>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        'This object will automatically log the beginning and end
        'of this routine's execution as well as how many milliseconds
        'it took to run.
        Using objTrace As New modPerformance.TraceObject

            ' The sort check below runs inside this Try. A rejected sort order is therefore caught
            ' by the general handler and reaches the caller wrapped a second time, behind the
            ' table error text.
            Try
                ' only allow column names, brackets, commas and sort directions in the sort order
                If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                'Pass SQL query, SQL connection object and SQL transaction object
                Dim strSQLQuery As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] " & _
                                                      "FROM [PRODUCT] " & _
                                                      "ORDER BY " & strOrderBy
                ' strOrderBy is spliced into the SQL text rather than bound as a parameter, so the
                ' pattern check is all that limits it. Only a comma-separated list of column names,
                ' each plain or bracketed, optionally dotted and followed by ASC or DESC, passes,
                ' e.g. "[fldProductDescription] DESC, fldProductCode".
                Using scCommand As New SqlCommand(strSQLQuery, scConnection, stTransaction)
                    ' Same 5 second limit as Fill; sorting the whole table has to fit inside it
                    ' too.
                    scCommand.CommandTimeout = 5
                    ' Rows go into a table named PRODUCT. If the DataSet already holds one, new
                    ' rows are appended to it, or matched and updated where that table has a
                    ' primary key.
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)

                        'Open SQL connection and add data to the specified DataSet
                        sdaDataAdapter.Fill(dsDataSet, "PRODUCT")

                    End Using
                End Using

            Catch excError As Threading.ThreadAbortException
                'log and do not handle
                objTrace.Exception(excError)
                'do not repackage as this is usually just part
                'of shutting down this thread
                Throw

            Catch excError As Exception
                ' log
                objTrace.Exception(excError)
                ' repackage
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & excError.Message, excError)

            End Try

        End Using

    End Sub

    '''  <summary>
    '''  Fills a DataSet with records from the PRODUCT table.
    '''  </summary>
    Friend Shared Overloads Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())

        'This object will automatically log the beginning and end
        'of this routine's execution as well as how many milliseconds
        'it took to run.
        Using objTrace As New modPerformance.TraceObject

            ' One equality test per parameter, all combined with AND. With no parameters, no WHERE
            ' is added and every row is returned.
            Try
                Dim strSQLQuery As String
                Dim aspParam As SqlParameter
                Dim alsFilters As New List(Of String)()
                'Pass SQL query, SQL connection object and SQL transaction object
                strSQLQuery = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] " & _
                              "FROM [PRODUCT]"
                    ' Parameter names double as column names, so each must be "@" followed by an
                    ' existing PRODUCT column. An unknown column makes SQL Server reject the whole
                    ' query, which is then repackaged below.
                    For Each aspParam In aspParams
                        ' make sure the parameter has the required leading '@'
                        If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        ' Trim strips "@" from both ends of the name, e.g. "@fldSpecieCode" gives
                        ' "[fldSpecieCode] = @fldSpecieCode". A Value of Nothing is not sent, and
                        ' SQL Server reports the parameter as missing. DBNull.Value is sent, but
                        ' "= NULL" matches no rows.
                        alsFilters.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    Next
                    ' With @fldProductActive and @fldSpecieCode this appends " WHERE
                    ' [fldProductActive] = @fldProductActive AND [fldSpecieCode] =
                    ' @fldSpecieCode".
                    If alsFilters.Count > 0 Then strSQLQuery &= " WHERE " & Join(alsFilters.ToArray(), " AND ")

                    Using scCommand As New SqlCommand(strSQLQuery, scConnection, stTransaction)
                        ' The 5 second limit also covers the filtered read.
                        scCommand.CommandTimeout = 5
                        ' A SqlParameter can belong to only one command's collection, and
                        ' disposing the command does not release it. The same parameter objects
                        ' cannot be passed to a later call; build new ones each time.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            'Open SQL connection and add data to the specified DataSet
                            sdaDataAdapter.Fill(dsDataSet, "PRODUCT")

                        End Using
                    End Using

            Catch excError As Threading.ThreadAbortException
                'log and do not handle
                objTrace.Exception(excError)
                'do not repackage as this is usually just part
                'of shutting down this thread
                Throw

            Catch excError As Exception
                ' log
                objTrace.Exception(excError)
                ' repackage
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & excError.Message, excError)

            End Try

        End Using

    End Sub

    '''  <summary>
    '''  Fills a DataSet with records from the PRODUCT table.
    '''  </summary>
    Friend Shared Overloads Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())

        'This object will automatically log the beginning and end
        'of this routine's execution as well as how many milliseconds
        'it took to run.
        Using objTrace As New modPerformance.TraceObject

            ' The WHERE clause is built before the sort order is checked. A bad sort order
            ' therefore fails only after every parameter name has passed its own check, and both
            ' kinds of failure are rewrapped by the general handler.
            Try
                Dim strSQLQuery As String
                Dim aspParam As SqlParameter
                Dim alsFilters As New List(Of String)()
                'Pass SQL query, SQL connection object and SQL transaction object
                strSQLQuery = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] " & _
                              "FROM [PRODUCT]"
                    For Each aspParam In aspParams
                        ' make sure the parameter has the required leading '@'
                        If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        ' Same name-to-column rule as Fill, e.g. "@fldProductCode" gives
                        ' "[fldProductCode] = @fldProductCode".
                        alsFilters.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    Next
                    ' ORDER BY has to follow WHERE in the statement, so the filters are appended
                    ' first.
                    If alsFilters.Count > 0 Then strSQLQuery &= " WHERE " & Join(alsFilters.ToArray(), " AND ")
                    ' only allow column names, brackets, commas and sort directions in the sort order
                    If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                    ' With filter @fldProductActive and sort "fldProductDescription" the query
                    ' ends " WHERE [fldProductActive] = @fldProductActive ORDER BY
                    ' fldProductDescription".
                    strSQLQuery &= " ORDER BY " & strOrderBy

                    Using scCommand As New SqlCommand(strSQLQuery, scConnection, stTransaction)
                        ' The 5 second limit includes the time SQL Server spends sorting.
                        scCommand.CommandTimeout = 5
                        ' The parameters are attached to this command and cannot be reused in
                        ' another call.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            'Open SQL connection and add data to the specified DataSet
                            sdaDataAdapter.Fill(dsDataSet, "PRODUCT")

                        End Using
                    End Using

            Catch excError As Threading.ThreadAbortException
                'log and do not handle
                objTrace.Exception(excError)
                'do not repackage as this is usually just part
                'of shutting down this thread
                Throw

            Catch excError As Exception
                ' log
                objTrace.Exception(excError)
                ' repackage
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & excError.Message, excError)

            End Try

        End Using

    End Sub

    '''  <summary>
    '''  Fills a DataSet with records from the PRODUCT table.
    '''  This version uses the SQL 'like' clause for strings allowing matches to be partial. i.e. All records with a 'Name' starting with 'Bob'.
    '''  </summary>
    Friend Shared Overloads Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())

        'This object will automatically log the beginning and end
        'of this routine's execution as well as how many milliseconds
        'it took to run.
        Using objTrace As New modPerformance.TraceObject

            ' This works like Fill with parameters, except that string-valued parameters are
            ' compared with LIKE instead of "=".
            Try
                Dim strSQLQuery As String
                Dim aspParam As SqlParameter
                Dim alsFilters As New List(Of String)()
                'Pass SQL query, SQL connection object and SQL transaction object
                strSQLQuery = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] " & _
                              "FROM [PRODUCT]"
                    ' Each name must still be "@" plus an existing PRODUCT column, whichever
                    ' comparison it ends up with.
                    For Each aspParam In aspParams
                        ' make sure the parameter has the required leading '@'
                        If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        ' The choice follows the runtime type of Value, not SqlDbType. A numeric
                        ' code held as a String gets LIKE, and a DBNull or Nothing value gets "=".
                        If TypeOf aspParam.Value Is String Then
                            ' No wildcards are added here, so the caller's value must carry them,
                            ' e.g. "Bob%" for names starting with Bob. Without % or _ the value
                            ' must match the whole field, and any % or _ already in the value acts
                            ' as a wildcard.
                            alsFilters.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                        Else
                        ' Non-string values keep the exact match used by Fill.
                        alsFilters.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                        End If
                    Next
                    ' Both kinds of condition are combined with AND, e.g. " WHERE
                    ' [fldProductDescription] LIKE @fldProductDescription AND [fldProductActive] =
                    ' @fldProductActive". With no parameters every row is returned.
                    If alsFilters.Count > 0 Then strSQLQuery &= " WHERE " & Join(alsFilters.ToArray(), " AND ")

                    ' The transaction must belong to scConnection, or be Nothing when none is
                    ' pending.
                    Using scCommand As New SqlCommand(strSQLQuery, scConnection, stTransaction)
                        ' Leading-wildcard patterns such as "%Bob" scan the whole table and still
                        ' have to finish within 5 seconds.
                        scCommand.CommandTimeout = 5
                        ' The parameters become owned by this command, so each call needs fresh
                        ' SqlParameter objects.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            'Open SQL connection and add data to the specified DataSet
                            sdaDataAdapter.Fill(dsDataSet, "PRODUCT")

                        End Using
                    End Using

            Catch excError As Threading.ThreadAbortException
                'log and do not handle
                objTrace.Exception(excError)
                'do not repackage as this is usually just part
                'of shutting down this thread
                Throw

            Catch excError As Exception
                ' log
                objTrace.Exception(excError)
                ' repackage
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & excError.Message, excError)

            End Try

        End Using
        
    End Sub

    '''  <summary>
    '''  Fills a DataSet with records from the PRODUCT table.
    '''  This version uses the SQL 'like' clause for strings allowing matches to be partial. i.e. All records with a 'Name' starting with 'Bob'.
    '''  </summary>
    Friend Shared Overloads Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())

        'This object will automatically log the beginning and end
        'of this routine's execution as well as how many milliseconds
        'it took to run.
        Using objTrace As New modPerformance.TraceObject

            ' This combines the LIKE filtering of FillLike with a checked ORDER BY appended after
            ' the WHERE clause.
            Try
                Dim strSQLQuery As String
                Dim aspParam As SqlParameter
                Dim alsFilters As New List(Of String)()
                'Pass SQL query, SQL connection object and SQL transaction object
                strSQLQuery = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] " & _
                              "FROM [PRODUCT]"
                    For Each aspParam In aspParams
                        ' make sure the parameter has the required leading '@'
                        If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        ' As in FillLike, a String value selects LIKE and anything else, including
                        ' DBNull, selects "=".
                        If TypeOf aspParam.Value Is String Then
                            ' The caller supplies any % or _ wildcards in the value itself.
                            alsFilters.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                        Else
                            alsFilters.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                        End If
                    Next
                    ' The WHERE clause must be complete before ORDER BY is appended.
                    If alsFilters.Count > 0 Then strSQLQuery &= " WHERE " & Join(alsFilters.ToArray(), " AND ")
                    ' only allow column names, brackets, commas and sort directions in the sort order
                    If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                    ' With "@fldProductDescription" = "Bob%" and sort "fldProductCode" the query
                    ' ends " WHERE [fldProductDescription] LIKE @fldProductDescription ORDER BY
                    ' fldProductCode".
                    strSQLQuery &= " ORDER BY " & strOrderBy
                    Using scCommand As New SqlCommand(strSQLQuery, scConnection, stTransaction)
                        ' The 5 second limit covers filtering and sorting together.
                        scCommand.CommandTimeout = 5
                        ' The parameters cannot be added to another command later, so each call
                        ' needs new SqlParameter objects.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            'Open SQL connection and add data to the specified DataSet
                            sdaDataAdapter.Fill(dsDataSet, "PRODUCT")

                        End Using
                    End Using

            Catch excError As Threading.ThreadAbortException
                'log and do not handle
                objTrace.Exception(excError)
                'do not repackage as this is usually just part
                'of shutting down this thread
                Throw

            Catch excError As Exception
                ' log
                objTrace.Exception(excError)
                ' repackage
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & excError.Message, excError)

            End Try

        End Using

    End Sub


End Class
