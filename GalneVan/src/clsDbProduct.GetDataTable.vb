Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct

  ''' <summary>
  ''' Fill data table based on aspParams names.
  ''' </summary>
  Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtProduct
    ' Each parameter name without its '@' is used as a column of Product, so "@fldSpecieCode"
    ' becomes "[fldSpecieCode] = @fldSpecieCode". Conditions are joined with AND. With no
    ' parameters there is no WHERE clause and every row is returned.
    Using doTrace = New TraceObject
      ' Everything from building the SQL to filling the table runs inside this Try, so a failure
      ' at any step is traced and rethrown from one place.
      Try
        Dim strSQL As String
        ' lstWhereParams holds one condition per parameter, in the order the caller passed them.
        ' That order changes only the text of the WHERE clause, not which rows match, because
        ' every condition is joined with AND.
        Dim lstWhereParams As New List(Of String)
        ' This column list is repeated word for word in every method here. Fill maps the result
        ' columns onto clsDtProduct by name, so keep the lists alike if every method is to return
        ' the same columns.
        strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        ' Calling the method with no arguments gives an empty array, so the loop is skipped.
        ' Passing Nothing explicitly as the array makes For Each throw NullReferenceException,
        ' which the general Catch wraps like any other failure.
        For Each prm In aspParams
          ' This check runs before any connection is opened. Because it sits inside the Try, the
          ' exception is caught below and rethrown wrapped in a second ApplicationException with
          ' the "clsDbProduct.GetDataTable" prefix.
          If Not prm.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prm.ParameterName)
          End If
          ' Trim removes '@' from both ends of the name. A DBNull value compared with "=" matches
          ' no row under the default ANSI_NULLS setting.
          lstWhereParams.Add("[" + prm.ParameterName.Trim("@"c) + "] = " + prm.ParameterName)
        Next prm
        ' An empty list means the caller gave no filter. Skipping WHERE here keeps the statement
        ' valid, because " WHERE " followed by nothing would be a syntax error.
        If lstWhereParams.Count > 0 Then
          ' With two parameters this appends " WHERE [fldSpecieCode] = @fldSpecieCode AND
          ' [fldProductActive] = @fldProductActive".
          strSQL = strSQL & " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
        End If
        ' The connection string is read from g_strConnectionString at each call, as in every
        ' method of this class. The Using block disposes the connection on every exit path, so it
        ' is released even when Open, Fill or the timeout throws.
        Using connection = New SqlClient.SqlConnection(g_strConnectionString)
          ' The connection is opened before Fill. A SqlDataAdapter leaves an already open
          ' connection open, so this Using block governs how long the connection lives, not the
          ' adapter.
          connection.Open()
          Using Command = New SqlClient.SqlCommand(strSQL, connection)
            ' The value is in seconds, twice the SqlCommand default of 30. A query that runs
            ' longer raises a SqlException, which is wrapped below.
            Command.CommandTimeout = 60
            ' The caller's SqlParameter objects are added as they are. A parameter still held by
            ' another SqlParameterCollection makes AddRange throw ArgumentException.
            Command.Parameters.AddRange(aspParams)
            ' The adapter runs Command as its SelectCommand. It needs no insert, update or delete
            ' commands because it only reads.
            Using Adapter As New SqlClient.SqlDataAdapter(Command)
              ' The result is assigned to the function name. No table is returned after an
              ' exception, because both Catch blocks rethrow.
              GetDataTable = New clsDtProduct
              ' Fill runs the query and adds one row per result row, in the order they are read.
              ' When nothing matches, the new table is still returned with zero rows. The row
              ' count that Fill returns is not used.
              Adapter.Fill(GetDataTable)
            End Using
          End Using
          ' This explicit Close runs only on the success path. On failure, the dispose at the end
          ' of the Using block closes the connection instead.
          connection.Close()
        End Using
      Catch expThreadAbort As System.Threading.ThreadAbortException
        ' The abort is handed to the trace object before it leaves this method.
        doTrace.Exception(expThreadAbort)
        ' Throw without an argument rethrows the same exception with its stack trace, so callers
        ' see ThreadAbortException itself rather than the ApplicationException wrapper built in
        ' the next Catch. This Catch has to stay before the general one, because Catch blocks are
        ' tried in order and the Exception block would otherwise take it.
        Throw
      Catch ex As Exception
        ' The failure is traced first and then wrapped. The new message joins the fixed prefix
        ' with ex.Message, so a timeout's own text appears after "Error retrieving data from table
        ' "Product": ".
        doTrace.Exception(ex)
        ' All other failures, including the '@' check above, reach callers as ApplicationException
        ' with the original exception as InnerException.
        Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " + ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  ''' This applies the same equality filter as GetDataTable, then appends strOrderBy after ORDER BY
  ''' exactly as given. It must therefore be a ready column list such as "[fldProductDescription]
  ''' ASC".
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtProduct
    ' Apart from the ORDER BY suffix, this method builds the same query with the same checks as
    ' GetDataTable(ParamArray) and handles errors the same way.
    Using doTrace = New TraceObject
      Try
        Dim strSQL As String
        Dim lstWhereParams As New List(Of String)
        strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        ' Each parameter becomes one equality condition, exactly as in GetDataTable. No LIKE is
        ' used here, even for String values.
        For Each prm In aspParams
          If Not prm.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prm.ParameterName)
          End If
          lstWhereParams.Add("[" + prm.ParameterName.Trim("@"c) + "] = " + prm.ParameterName)
        Next prm
        ' Without parameters the statement goes straight from FROM [Product] to ORDER BY, which is
        ' still valid SQL.
        If lstWhereParams.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
        End If
        ' ORDER BY has to follow the WHERE clause, so this is appended last.
        strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using connection = New SqlClient.SqlConnection(g_strConnectionString)
          connection.Open()
          Using Command = New SqlClient.SqlCommand(strSQL, connection)
            Command.CommandTimeout = 60
            ' The same SqlParameter objects that named the WHERE conditions are attached here, so
            ' each @name in strSQL has a value supplied.
            Command.Parameters.AddRange(aspParams)
            Using Adapter As New SqlClient.SqlDataAdapter(Command)
              GetDataTableSort = New clsDtProduct
              ' Rows enter the table in the order the server sends them, so the ORDER BY order
              ' survives in the table's Rows collection.
              Adapter.Fill(GetDataTableSort)
            End Using
          End Using
          connection.Close()
        End Using
      Catch expThreadAbort As System.Threading.ThreadAbortException
        doTrace.Exception(expThreadAbort)
        ' As in GetDataTable, the abort passes through without being wrapped.
        Throw
      Catch ex As Exception
        doTrace.Exception(ex)
        ' The message prefix reads clsDbProduct.GetDataTable in this method as well. That text in
        ' a log does not by itself tell which of the six methods failed.
        Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " + ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  ''' Filters Product like GetDataTable(ParamArray), but each String-valued parameter is matched
  ''' with LIKE instead of "=", and no ORDER BY is added. The method adds no wildcards, so any
  ''' wildcard has to be inside the value itself.
  ''' </summary>
  Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtProduct
    Using doTrace = New TraceObject
      Try
        Dim strSQL As String
        ' As in the other ParamArray methods, one condition is collected per parameter and they
        ' are joined with AND below.
        Dim lstWhereParams As New List(Of String)
        strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        For Each prm In aspParams
          If Not prm.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prm.ParameterName)
          End If
          ' The choice depends on the runtime type of Value. Numbers, booleans, dates, DBNull and
          ' Nothing all fall through to "=".
          If TypeOf prm.Value Is String Then
            ' For example, a parameter "@fldProductDescription" with value "%rib%" yields
            ' "[fldProductDescription] LIKE @fldProductDescription" and matches any description
            ' containing "rib". A value without %, _ or bracket patterns matches only the whole
            ' text.
            lstWhereParams.Add("[" + prm.ParameterName.Trim("@"c) + "] LIKE " + prm.ParameterName)
          Else
            ' A non-string parameter such as "@fldProductActive" set to True yields
            ' "[fldProductActive] = @fldProductActive", the same condition GetDataTable builds.
            lstWhereParams.Add("[" + prm.ParameterName.Trim("@"c) + "] = " + prm.ParameterName)
          End If
        Next prm
        ' Conditions of both kinds are joined with AND, so a row must satisfy every LIKE and every
        ' equality to be returned.
        If lstWhereParams.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
        End If
        Using connection = New SqlClient.SqlConnection(g_strConnectionString)
          connection.Open()
          Using Command = New SqlClient.SqlCommand(strSQL, connection)
            Command.CommandTimeout = 60
            ' AddRange attaches the parameters with their own types and values. LIKE receives the
            ' pattern text unchanged.
            Command.Parameters.AddRange(aspParams)
            Using Adapter As New SqlClient.SqlDataAdapter(Command)
              GetDataTableLike = New clsDtProduct
              ' No ORDER BY is sent, so the row order in the returned table is whatever the server
              ' produces.
              Adapter.Fill(GetDataTableLike)
            End Using
          End Using
          connection.Close()
        End Using
      Catch expThreadAbort As System.Threading.ThreadAbortException
        doTrace.Exception(expThreadAbort)
        Throw
      Catch ex As Exception
        doTrace.Exception(ex)
        Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " + ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  ''' This combines the LIKE filtering of GetDataTableLike with the ORDER BY handling of
  ''' GetDataTableSort. strOrderBy is appended after ORDER BY exactly as given.
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtProduct
    Using doTrace = New TraceObject
      Try
        Dim strSQL As String
        Dim lstWhereParams As New List(Of String)
        strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        ' This loop combines the per-parameter choice of GetDataTableLike with the '@' check
        ' shared by every ParamArray method here.
        For Each prm In aspParams
          If Not prm.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prm.ParameterName)
          End If
          ' The test looks at the value's runtime type, not at SqlDbType. A String value sent with
          ' a numeric SqlDbType still gets LIKE.
          If TypeOf prm.Value Is String Then
            lstWhereParams.Add("[" + prm.ParameterName.Trim("@"c) + "] LIKE " + prm.ParameterName)
          Else
            lstWhereParams.Add("[" + prm.ParameterName.Trim("@"c) + "] = " + prm.ParameterName)
          End If
        Next prm
        ' When a WHERE clause is present, it is placed between FROM and ORDER BY, the only
        ' position SQL Server accepts for it.
        If lstWhereParams.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(lstWhereParams.ToArray(), " AND ")
        End If
        ' For example, strOrderBy "[fldProductDescription] DESC" gives "... ORDER BY
        ' [fldProductDescription] DESC". Nothing or "" gives "ORDER BY (SELECT NULL)", which keeps
        ' the statement valid but leaves the row order unspecified. A string of only spaces is not
        ' empty, so it produces an incomplete ORDER BY, and the server's syntax error surfaces as
        ' ApplicationException.
        strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using connection = New SqlClient.SqlConnection(g_strConnectionString)
          connection.Open()
          Using Command = New SqlClient.SqlCommand(strSQL, connection)
            Command.CommandTimeout = 60
            Command.Parameters.AddRange(aspParams)
            Using Adapter As New SqlClient.SqlDataAdapter(Command)
              GetDataTableLikeSort = New clsDtProduct
              ' Fill keeps the order in which the server returns rows, so the sorted order is
              ' preserved in the returned table.
              Adapter.Fill(GetDataTableLikeSort)
            End Using
          End Using
          connection.Close()
        End Using
      Catch expThreadAbort As System.Threading.ThreadAbortException
        doTrace.Exception(expThreadAbort)
        Throw
      Catch ex As Exception
        doTrace.Exception(ex)
        Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " + ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' This overload looks up a single product code. A String argument binds here rather than to the
  ''' ParamArray overload, which takes only SqlParameter. It returns an empty table when no row has
  ''' this code.
  ''' </summary>
  Friend Shared Function GetDataTable(strfldProductCode As String) As clsDtProduct
    ' The query text here is fixed. Only the value of @fldProductCode changes between calls, and
    ' no WHERE clause is built from the caller's input.
    Using doTrace = New TraceObject
      Try
        Dim strSQL As String
        ' The filter is always the single equality on fldProductCode. No other column can be
        ' filtered through this overload.
        strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"
        Using connection = New SqlClient.SqlConnection(g_strConnectionString)
          ' The connection is opened before the command is built, matching the order used by every
          ' other method here.
          connection.Open()
          Using Command = New SqlClient.SqlCommand(strSQL, connection)
            Command.CommandTimeout = 60
            ' AddWithValue infers NVarChar from the String. If strfldProductCode is Nothing, the
            ' parameter has no value, SQL Server rejects the call, and the error surfaces as
            ' ApplicationException.
            Command.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
            Using Adapter As New SqlClient.SqlDataAdapter(Command)
              GetDataTable = New clsDtProduct
              ' When the code matches no row, Fill leaves the new table empty and that empty table
              ' is returned.
              Adapter.Fill(GetDataTable)
            End Using
          End Using
          ' This line is reached only when Fill has succeeded.
          connection.Close()
        End Using
      Catch expThreadAbort As System.Threading.ThreadAbortException
        doTrace.Exception(expThreadAbort)
        Throw
      Catch ex As Exception
        doTrace.Exception(ex)
        ' The original exception is passed to doTrace before it is wrapped, so it reaches the
        ' trace object even if the caller discards the ApplicationException.
        Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " + ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  ''' This is the product-code lookup of GetDataTable(String) with strOrderBy appended after ORDER
  ''' BY exactly as given.
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, strfldProductCode As String) As clsDtProduct
    ' This overload is chosen when the second argument is a String. The other GetDataTableSort
    ' takes only SqlParameter values after strOrderBy, and a String cannot convert to
    ' SqlParameter.
    Using doTrace = New TraceObject
      Try
        Dim strSQL As String
        ' The ORDER BY suffix is built inline with the same rule as the other sort methods, so
        ' Nothing or "" becomes (SELECT NULL). Because the filter is on a single code, the sort
        ' only arranges the rows that share that code.
        strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using connection = New SqlClient.SqlConnection(g_strConnectionString)
          connection.Open()
          Using Command = New SqlClient.SqlCommand(strSQL, connection)
            ' The 60-second timeout is the same in every method of this class.
            Command.CommandTimeout = 60
            ' The parameter name must match the @fldProductCode placeholder in strSQL exactly, or
            ' the query fails for lack of a supplied value.
            Command.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
            Using Adapter As New SqlClient.SqlDataAdapter(Command)
              GetDataTableSort = New clsDtProduct
              ' Rows keep the ORDER BY order as they are added to the new table.
              Adapter.Fill(GetDataTableSort)
            End Using
          End Using
          connection.Close()
        End Using
      Catch expThreadAbort As System.Threading.ThreadAbortException
        doTrace.Exception(expThreadAbort)
        Throw
      Catch ex As Exception
        doTrace.Exception(ex)
        ' Callers catching ApplicationException receive every failure of this method in that one
        ' type, including an unreachable server or a malformed strOrderBy, with the cause in
        ' InnerException.
        Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " + ex.Message, ex)
      End Try
    End Using
  End Function
End Class
