' Reads rows of the Product table over a connection the caller supplies, and builds each query
' from the same list of Product columns. The query is narrowed in one of four ways: a single
' product code, a product code plus a validated sort clause, equality on each SqlParameter name,
' or LIKE on string-valued parameters. Results go either into a new clsDsProduct dataset under the
' "Product" table name, or into a clsDrProduct taken as the first row of a clsDtProduct. Every
' method runs inside a TraceObject. Failures are logged to it and rethrown as an
' ApplicationException carrying the original as InnerException, except thread aborts, which are
' rethrown unchanged. No method here opens, closes or disposes the connection or the transaction
' the caller passes in.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProduct

#Region "Public Load Methods"

  ''' <summary>
  ''' Returns the rows for one product code, ordered by a caller-supplied column list. Because the
  ''' sort text is joined into the SQL rather than bound, it must first pass
  ''' g_strOrderByListPattern. Null and empty sort text both fall back to an unordered ORDER BY, but
  ''' only if that pattern accepts an empty string.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal strfldProductCode As String) As clsDsProduct
    ' The trace object spans the whole method, so the catch blocks below can log to it before
    ' anything is rethrown.
    Using ttTrace As New TraceObject()
      Try
        ' The sort clause cannot be passed as a parameter, so only column lists are accepted.
        If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
          ' This throw is inside the Try, so the general catch below wraps it in a second
          ' ApplicationException. Callers therefore see the "Invalid sort order" text after the
          ' method prefix, and this exception as InnerException.
          Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
        ' The SQL always ends in ORDER BY, so an empty sort needs a placeholder. "(SELECT NULL)"
        ' satisfies the syntax without imposing any order. For example, "[fldProductDescription]
        ' DESC" produces "ORDER BY [fldProductDescription] DESC", and Nothing produces "ORDER BY
        ' (SELECT NULL)".
        Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], " & _
                   "[fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], " & _
                   "[fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " & _
                   "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " & _
                   "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], " & _
                   "[fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], " & _
                   "[fldProductValue], [fldProductLevel], [fldProductPieces], " & _
                   "[fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], " & _
                   "[fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " & _
                   "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], " & _
                   "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                   "[fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], " & _
                   "[fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " & _
                   "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                   "[fldProductNutritionPotassium], [fldProductNutritionSodium], " & _
                   "[fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], " & _
                   "[fldProductNutritionFatTotal], [fldProductNutritionProtein], " & _
                   "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                   "[fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], " & _
                   "[fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " & _
                   "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                   "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                   "[fldProductRetailReadyDescription], [fldProductPickedTarget], " & _
                   "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " & _
                   "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " & _
                   "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], " & _
                   "[fldProductExport], [fldProductCustom4], [fldProductCustom5], " & _
                   "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] " & _
                   "FROM [Product] " & _
                   "WHERE [fldProductCode] = @fldProductCode " & _
                   "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


        ' The command is bound to the caller's connection only. No transaction is passed, so this
        ' overload cannot be used while that connection has a pending local transaction, because
        ' SqlClient rejects commands that are not enlisted in it.
        Using cmdSelect As New SqlCommand(strSQL, scConnection)
          ' Sixty seconds, rather than the SqlCommand default of thirty, before the query is
          ' abandoned with a timeout exception.
          cmdSelect.CommandTimeout = 60
          ' The product code is bound as a parameter, not concatenated. AddWithValue infers the
          ' SQL type from the .NET value, so a String is sent as nvarchar.
          cmdSelect.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
          Using adSelect As New SqlDataAdapter(cmdSelect)
            ' Assigning to the function name sets the return value. The dataset is only handed
            ' back if Fill completes, because every failure path rethrows.
            GetDataSetSort = New clsDsProduct()
            ' Fill opens the connection if it is closed and closes it again afterwards; an already
            ' open connection is left open. No match yields an empty "Product" table, not Nothing.
            adSelect.Fill(GetDataSetSort, "Product")
          End Using ' adSelect
        End Using ' cmdSelect
      Catch oe As Threading.ThreadAbortException
        ' A thread abort is logged but rethrown with a bare Throw, so it keeps its type and stack
        ' and is not wrapped by the general handler below.
        ttTrace.Exception(oe)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        ' Every other failure, including a bad sort order or a SQL error, becomes an
        ' ApplicationException whose message has the table name and the original message, with the
        ' original kept as InnerException.
        Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Function

  ''' <summary>
  ''' Same as the sorted load with the ORDER BY left out, so rows for a product code come back in
  ''' whatever order the server returns them.
  ''' </summary>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal strfldProductCode As String) As clsDsProduct
    Using ttTrace As New TraceObject()
      Try
        ' The column names must match the columns of the typed "Product" table in clsDsProduct,
        ' because Fill maps result columns to table columns by name.
        Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], " & _
                   "[fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], " & _
                       "[fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], " & _
                       "[fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " & _
                       "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " & _
                       "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], " & _
                       "[fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], " & _
                       "[fldProductValue], [fldProductLevel], [fldProductPieces], " & _
                       "[fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], " & _
                       "[fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " & _
                       "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], " & _
                       "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                       "[fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], " & _
                       "[fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " & _
                       "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                       "[fldProductNutritionPotassium], [fldProductNutritionSodium], " & _
                       "[fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], " & _
                       "[fldProductNutritionFatTotal], [fldProductNutritionProtein], " & _
                       "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                       "[fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], " & _
                       "[fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " & _
                       "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                       "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                       "[fldProductRetailReadyDescription], [fldProductPickedTarget], " & _
                       "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " & _
                       "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " & _
                       "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], " & _
                       "[fldProductExport], [fldProductCustom4], [fldProductCustom5], " & _
                       "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] " & _
                "FROM [Product] WHERE [fldProductCode] = @fldProductCode"

        Using cmdSelect As New SqlCommand(strSQL, scConnection)
          cmdSelect.CommandTimeout = 60
          ' The code is compared with "=" through a bound parameter, so characters such as % or _
          ' in it are matched literally.
          cmdSelect.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
          Using adSelect As New SqlDataAdapter(cmdSelect)
            GetRecord = New clsDsProduct()
            ' If the code is not found, Fill leaves the typed table empty. Callers detect "not
            ' found" by row count, not by a null result.
            adSelect.Fill(GetRecord, "Product")
          End Using ' adSelect
        End Using ' cmdSelect
      Catch oe As Threading.ThreadAbortException
        ttTrace.Exception(oe)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        ' Thread aborts were already rethrown above, so only other exceptions reach this wrap.
        Throw New ApplicationException("clsDbProduct.GetRecord: Error retrieving data from table ""Product"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Function

  ''' <summary>
  ''' Builds its WHERE clause from the parameters themselves: each parameter's name, minus the '@',
  ''' is taken as a Product column and compared for equality with the parameter's value. Passing no
  ''' parameters omits WHERE and loads the whole table.
  ''' </summary>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct
    Using ttTrace As New TraceObject()
      Try
        Dim strSQL As String
        ' Collects one condition per parameter, in the order the parameters were passed, for
        ' joining with AND below.
        Dim lstSQL As New List(Of String)

        strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], " & _
                   "[fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], " & _
                       "[fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], " & _
                       "[fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " & _
                       "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " & _
                       "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], " & _
                       "[fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], " & _
                       "[fldProductValue], [fldProductLevel], [fldProductPieces], " & _
                       "[fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], " & _
                       "[fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " & _
                       "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], " & _
                       "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                       "[fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], " & _
                       "[fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " & _
                       "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                       "[fldProductNutritionPotassium], [fldProductNutritionSodium], " & _
                       "[fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], " & _
                       "[fldProductNutritionFatTotal], [fldProductNutritionProtein], " & _
                       "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                       "[fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], " & _
                       "[fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " & _
                       "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                       "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                       "[fldProductRetailReadyDescription], [fldProductPickedTarget], " & _
                       "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " & _
                       "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " & _
                       "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], " & _
                       "[fldProductExport], [fldProductCustom4], [fldProductCustom5], " & _
                       "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        ' Each name is used twice, once as a column and once as a placeholder, so it has to be a
        ' valid Product column name with a leading '@'.
        For Each spParam As SqlParameter In aspParams
          ' Without the leading '@' the placeholder in the SQL would not be a variable, so the
          ' name is rejected before any SQL is sent. This exception is itself wrapped by the
          ' general catch.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' Trim removes '@' from both ends of the name. For example, "@fldSpecieCode" becomes
          ' "[fldSpecieCode] = @fldSpecieCode".
          lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        ' Zero parameters leaves the SELECT unfiltered, so every Product row is loaded.
        If lstSQL.Count > 0 Then
          ' Join is the Visual Basic Strings.Join. For example, "@fldSpecieCode" and
          ' "@fldProductActive" give " WHERE [fldSpecieCode] = @fldSpecieCode AND
          ' [fldProductActive] = @fldProductActive".
          strSQL += " WHERE " & Join(lstSQL.ToArray, " AND ")
        End If

        Using cmdSelect As New SqlCommand(strSQL, scConnection)
          cmdSelect.CommandTimeout = 60
          ' The caller's own SqlParameter objects are added here, not copies. SqlClient lets a
          ' parameter belong to only one collection, so each call needs parameter objects that are
          ' not already attached to another command.
          cmdSelect.Parameters.AddRange(aspParams)
          Using adSelect As New SqlDataAdapter(cmdSelect)
            GetRecord = New clsDsProduct()
            ' Fills a fresh clsDsProduct, so rows from earlier calls never mix into the result.
            adSelect.Fill(GetRecord, "Product")
          End Using ' adSelect
        End Using ' cmdSelect
      Catch oe As Threading.ThreadAbortException
        ttTrace.Exception(oe)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbProduct.GetRecord: Error retrieving data from table ""Product"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Function

  ''' <summary>
  ''' Like the parameter-based GetRecord, except that a parameter whose Value is a String is
  ''' compared with LIKE. Pattern characters such as % and _ in the value act as wildcards, and the
  ''' caller must supply them.
  ''' </summary>
  Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct
    Using ttTrace As New TraceObject()
      Try
        Dim strSQL As String
        Dim lstSQL As New List(Of String)

        strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], " & _
                   "[fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], " & _
                       "[fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], " & _
                       "[fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " & _
                       "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " & _
                       "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], " & _
                       "[fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], " & _
                       "[fldProductValue], [fldProductLevel], [fldProductPieces], " & _
                       "[fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], " & _
                       "[fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " & _
                       "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], " & _
                       "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                       "[fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], " & _
                       "[fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " & _
                       "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                       "[fldProductNutritionPotassium], [fldProductNutritionSodium], " & _
                       "[fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], " & _
                       "[fldProductNutritionFatTotal], [fldProductNutritionProtein], " & _
                       "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                       "[fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], " & _
                       "[fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " & _
                       "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                       "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                       "[fldProductRetailReadyDescription], [fldProductPickedTarget], " & _
                       "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " & _
                       "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " & _
                       "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], " & _
                       "[fldProductExport], [fldProductCustom4], [fldProductCustom5], " & _
                       "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            ' Same '@' rule as the other parameter overloads, because the name again serves as
            ' both column and placeholder.
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' The choice rests on the runtime type of Value, not on the parameter's SqlDbType.
          ' Nothing and DBNull are not String, so they take the "=" branch.
          If TypeOf spParam.Value Is String Then
            ' For example, "@fldProductDescription" with value "Beef%" gives
            ' "[fldProductDescription] LIKE @fldProductDescription" and matches descriptions that
            ' start with Beef. Without a wildcard, LIKE matches only the whole value.
            lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            ' Numbers, dates, Booleans and other non-string values keep exact equality. For
            ' example, "@fldProductTypeID" = 3 gives "[fldProductTypeID] = @fldProductTypeID".
            lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If lstSQL.Count > 0 Then
          ' String and non-string conditions are joined together with AND. For example,
          ' "[fldProductDescription] LIKE @fldProductDescription AND [fldProductTypeID] =
          ' @fldProductTypeID".
          strSQL += " WHERE " & Join(lstSQL.ToArray, " AND ")
        End If

        Using cmdSelect As New SqlCommand(strSQL, scConnection)
          cmdSelect.CommandTimeout = 60
          ' The same single-collection rule applies as in GetRecord: the parameters become part of
          ' this command's collection.
          cmdSelect.Parameters.AddRange(aspParams)
          Using adSelect As New SqlDataAdapter(cmdSelect)
            GetRecordLike = New clsDsProduct()
            ' An empty match still returns a dataset with an empty "Product" table.
            adSelect.Fill(GetRecordLike, "Product")
          End Using ' adSelect
        End Using ' cmdSelect
      Catch oe As Threading.ThreadAbortException
        ttTrace.Exception(oe)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbProduct.GetRecord: Error retrieving data from table ""Product"": " & ex.Message, ex)
      End Try
    End Using ' ttTrace
  End Function

  ''' <summary>
  ''' Returns the first Product row read by an unfiltered SELECT, or Nothing when the table is
  ''' empty. With no ORDER BY, which row comes first is not fixed by the query.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrProduct
    Using ttTrace As New TraceObject()
      ' Starts as Nothing so an empty result returns Nothing rather than throwing.
      Dim drProduct As clsDrProduct = Nothing
      Try
        ' The column list must match clsDtProduct, since Fill maps columns by name into that typed
        ' table.
        Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], " & _
                   "[fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], " & _
                   "[fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " & _
                   "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " & _
                   "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], " & _
                   "[fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], " & _
                   "[fldProductValue], [fldProductLevel], [fldProductPieces], " & _
                   "[fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], " & _
                   "[fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " & _
                   "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], " & _
                   "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                   "[fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], " & _
                   "[fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " & _
                   "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                   "[fldProductNutritionPotassium], [fldProductNutritionSodium], " & _
                   "[fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], " & _
                   "[fldProductNutritionFatTotal], [fldProductNutritionProtein], " & _
                   "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                   "[fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], " & _
                   "[fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " & _
                   "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                   "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                   "[fldProductRetailReadyDescription], [fldProductPickedTarget], " & _
                   "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " & _
                   "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " & _
                   "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], " & _
                   "[fldProductExport], [fldProductCustom4], [fldProductCustom5], " & _
                   "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

        ' The transaction is passed to the command because SqlClient refuses to run a command on a
        ' connection with a pending local transaction unless the command is enlisted in it.
        ' Nothing is acceptable when no transaction is open.
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdSelect.CommandTimeout = 60
          Using adSelect As New SqlDataAdapter(cmdSelect)
            Using dtProduct As New clsDtProduct()
              ' The whole result set is read into the table even though only its first row is
              ' used.
              adSelect.Fill(dtProduct)
              ' Zero rows leaves drProduct as Nothing; extra rows are ignored.
              If dtProduct.Rows.Count > 0 Then
                ' The cast succeeds only if clsDtProduct creates its rows as clsDrProduct.
                drProduct = CType(dtProduct.Rows(0), clsDrProduct)
              End If
            End Using ' dtProduct
          End Using ' adSelect
        End Using ' cmdSelect
      Catch oe As Threading.ThreadAbortException
        ttTrace.Exception(oe)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & ex.Message, ex)
      End Try
      ' Returned after the Try so both the found and not-found cases leave the method through one
      ' exit, and the trace object is disposed on the way out.
      Return drProduct
    End Using ' ttTrace
  End Function

  ''' <summary>
  ''' Looks up one row inside the caller's transaction, filtered by equality on each parameter's
  ''' name, using the same rules as the parameter-based GetRecord. It returns the first match or
  ''' Nothing.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrProduct
    Using ttTrace As New TraceObject()
      Dim drProduct As clsDrProduct = Nothing
      Try
        Dim strSQL As String
        Dim lstSQL As New List(Of String)
        strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], " & _
                   "[fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], " & _
                   "[fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " & _
                   "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " & _
                   "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], " & _
                   "[fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], " & _
                   "[fldProductValue], [fldProductLevel], [fldProductPieces], " & _
                   "[fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], " & _
                   "[fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " & _
                   "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], " & _
                   "[fldProductCounter], [fldProductShelfSize], [fldProductPicked], " & _
                   "[fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], " & _
                   "[fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " & _
                   "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " & _
                       "[fldProductNutritionPotassium], [fldProductNutritionSodium], " & _
                   "[fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], " & _
                   "[fldProductNutritionFatTotal], [fldProductNutritionProtein], " & _
                   "[fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], " & _
                   "[fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], " & _
                   "[fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " & _
                       "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " & _
                   "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " & _
                   "[fldProductRetailReadyDescription], [fldProductPickedTarget], " & _
                   "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " & _
                       "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " & _
                   "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], " & _
                   "[fldProductExport], [fldProductCustom4], [fldProductCustom5], " & _
                   "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        ' Each parameter becomes an equality condition on the column named after it. String values
        ' are not switched to LIKE here, unlike GetRecordLike.
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' For example, "@fldProductCode" gives "[fldProductCode] = @fldProductCode". The '@' is
          ' trimmed from both ends of the name.
          lstSQL.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If lstSQL.Count > 0 Then
          ' With no parameters there is no WHERE, and the result is the same as the
          ' transaction-only overload: the first row of the whole table.
          strSQL += " WHERE " & Join(lstSQL.ToArray, " AND ")
        End If

        ' Enlisting in stTransaction lets the read run on a connection with an open transaction,
        ' and also see rows that transaction has changed but not yet committed.
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdSelect.CommandTimeout = 60
          ' The caller's parameter objects join this command's collection, so they must not
          ' already belong to another command.
          cmdSelect.Parameters.AddRange(aspParams)
          Using adSelect As New SqlDataAdapter(cmdSelect)
            Using dtProduct As New clsDtProduct()
              ' All matching rows are loaded; a filter on a unique column keeps this to one row.
              adSelect.Fill(dtProduct)
              If dtProduct.Rows.Count > 0 Then
                ' When several rows match, which one is first depends on the order the server
                ' returns them in.
                drProduct = CType(dtProduct.Rows(0), clsDrProduct)
              End If
            End Using ' dtProduct
          End Using ' adSelect
        End Using ' cmdSelect
      Catch oe As Threading.ThreadAbortException
        ttTrace.Exception(oe)
        Throw
      Catch ex As Exception
        ttTrace.Exception(ex)
        Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & ex.Message, ex)
      End Try
      ' Nothing here means no row matched the parameters, not that an error occurred, because
      ' errors are thrown instead.
      Return drProduct
    End Using ' ttTrace
  End Function

#End Region

End Class
