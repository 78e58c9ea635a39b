' Reads rows of the Product table into a clsDsProduct DataSet, using a connection and an optional
' transaction supplied by the caller. The parameter-array methods build their WHERE clause from
' the SqlParameter names, taking each name without its '@' as a column. The Like variants compare
' string values with LIKE instead of '='. The Sort variants append an ORDER BY after the filter.
' The code-keyed methods use a fixed WHERE on fldProductCode. Every method selects the same
' columns, waits up to 60 seconds, reports failures to a trace object and rethrows them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct
#Region "Methods"
   Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct
      ' The trace object lives for the whole call, so it is disposed on every exit path, including
      ' returns and rethrows. Each exception is handed to it before it leaves.
      Using tro As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            ' Holds one condition per parameter, in the order the parameters were passed, to be
            ' joined into the WHERE clause.
            Dim liParams As New System.Collections.Generic.List(Of String)
            ' The column list is repeated in each method here, so the filled table has the same
            ' shape whichever method is used. A column added to the table appears in a method's
            ' result only if it is added to that method's copy.
            strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
            For Each spParam In aspParams
               ' The name also serves as the column reference, so a name without '@' is rejected
               ' before any SQL runs. That ApplicationException is caught below and wrapped like a
               ' database error.
               If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
               ' Trim removes '@' from both ends, so '@fldProductCode' yields '[fldProductCode] =
               ' @fldProductCode'. The value stays in the parameter and never enters the SQL text.
               liParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            ' With no conditions the statement stays unfiltered. Otherwise the conditions are
            ' joined with AND, so two parameters give 'WHERE a = @a AND b = @b'.
            If liParams.Count > 0 Then strSQL += " WHERE " & Join(liParams.ToArray, " AND ")
            ' Passing the transaction enlists the command in it. When a transaction is given, the
            ' connection must already be open and must own that transaction. Passing Nothing runs
            ' the query outside any transaction.
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               ' Allows sixty seconds, double the SqlCommand default of thirty, before the query
               ' is abandoned with a timeout error.
               scmCommand.CommandTimeout = 60
               ' The caller's own parameter objects are attached. A SqlParameter can belong to
               ' only one parameter collection, so each call needs instances that have not already
               ' been added to another command.
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  Dim dsData As New clsDsProduct
                  ' Fill takes a DataSet, so clsDsProduct is one. The rows go into its table named
                  ' 'Product'. Fill opens and closes the connection itself only when it finds the
                  ' connection closed.
                  sdaAdapter.Fill(dsData, "Product")
                  ' Returning inside the Using blocks disposes the adapter and the command. The
                  ' filled DataSet is disconnected and stays usable afterwards.
                  Return dsData
               End Using
            End Using
         Catch tae As Threading.ThreadAbortException
            ' Thread aborts are reported and rethrown unchanged, so they never reach the wrapping
            ' handler below.
            tro.Exception(tae)
            Throw
         Catch ex As Exception
            ' The exception is reported before wrapping, so the trace object receives the original
            ' and not the wrapper.
            tro.Exception(ex)
            ' Every other failure, including the '@' check above, reaches the caller as an
            ' ApplicationException. It carries the original exception as InnerException, with the
            ' original message appended to its own.
            Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Filters exactly like the parameter-array GetDataSet, then sorts. The sort list comes first in
   ''' the signature because a ParamArray must be the last parameter.
   ''' </summary>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct
      Using tro As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            Dim liParams As New System.Collections.Generic.List(Of String)
            strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
               liParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next
            ' SQL requires WHERE before ORDER BY, so the filter is attached first and the sort is
            ' appended after it.
            If liParams.Count > 0 Then strSQL += " WHERE " & Join(liParams.ToArray, " AND ")
            ' strOrderBy is appended verbatim after the WHERE clause, so it must be a complete
            ' ORDER BY list such as "[fldProductDescription], [fldProductCode] DESC".
            strSQL += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            ' The finished statement has the form SELECT … FROM [Product] [WHERE …] ORDER BY …,
            ' and it is executed the same way as in GetDataSet.
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  Dim dsData As New clsDsProduct
                  sdaAdapter.Fill(dsData, "Product")
                  Return dsData
               End Using
            End Using
         Catch tae As Threading.ThreadAbortException
            tro.Exception(tae)
            Throw
         Catch ex As Exception
            tro.Exception(ex)
            Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
         End Try
      End Using
   End Function

   Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct
      Using tro As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            Dim liParams As New System.Collections.Generic.List(Of String)
            strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
               ' The choice follows the runtime type of Value, not the parameter's SqlDbType. A
               ' Value of Nothing, DBNull or a number takes the '=' branch even on a text column.
               If TypeOf spParam.Value Is String Then
                  ' The column is still named by the parameter, so '@fldProductCode' with 'AB%'
                  ' yields '[fldProductCode] LIKE @fldProductCode'.
                  liParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  ' Values that are not strings, such as numbers, booleans and dates, are compared
                  ' exactly.
                  liParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            If liParams.Count > 0 Then strSQL += " WHERE " & Join(liParams.ToArray, " AND ")
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               ' The wildcard characters travel inside the parameter values, so nothing but the
               ' operator changes in the SQL text.
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  Dim dsData As New clsDsProduct
                  sdaAdapter.Fill(dsData, "Product")
                  Return dsData
               End Using
            End Using
         Catch tae As Threading.ThreadAbortException
            tro.Exception(tae)
            Throw
         Catch ex As Exception
            tro.Exception(ex)
            Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Combines the LIKE filtering of GetDataSetLike with the ORDER BY handling of GetDataSetSort.
   ''' strOrderBy follows the same rule there: it must be a complete ORDER BY list.
   ''' </summary>
   Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct
      Using tro As New modPerformance.TraceObject
         Try
            Dim strSQL As String
            Dim liParams As New System.Collections.Generic.List(Of String)
            strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
            For Each spParam In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
               ' Only string values switch to LIKE. A mixed call such as @fldProductDescription =
               ' '%RUMP%' with @fldProductActive = True gives '[fldProductDescription] LIKE
               ' @fldProductDescription AND [fldProductActive] = @fldProductActive'.
               If TypeOf spParam.Value Is String Then
                  liParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  liParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next
            If liParams.Count > 0 Then strSQL += " WHERE " & Join(liParams.ToArray, " AND ")
            ' An empty or Nothing sort list becomes ORDER BY (SELECT NULL). This keeps the
            ' statement valid, since a bare ORDER BY would be a syntax error, while imposing no
            ' order, so rows arrive in whatever order the server produces.
            strSQL += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddRange(aspParams)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  Dim dsData As New clsDsProduct
                  sdaAdapter.Fill(dsData, "Product")
                  ' The rows are in the order produced by the ORDER BY, because Fill adds them in
                  ' the order it reads them.
                  Return dsData
               End Using
            End Using
         Catch tae As Threading.ThreadAbortException
            tro.Exception(tae)
            Throw
         Catch ex As Exception
            tro.Exception(ex)
            Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Overload for a single product code. A String third argument selects this overload over the
   ''' parameter-array one, because a String does not convert to SqlParameter. The WHERE clause is
   ''' fixed, so no name checks are needed.
   ''' </summary>
   Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String) As clsDsProduct
      Using tro As New modPerformance.TraceObject
         Try
            Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               ' AddWithValue infers NVarChar from the String. A strfldProductCode of Nothing
               ' leaves the parameter unsent, so SQL Server rejects the query and the caller
               ' receives the wrapped ApplicationException.
               scmCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  Dim dsData As New clsDsProduct
                  sdaAdapter.Fill(dsData, "Product")
                  ' The table holds zero rows when no product has that code.
                  Return dsData
               End Using
            End Using
         Catch tae As Threading.ThreadAbortException
            tro.Exception(tae)
            Throw
         Catch ex As Exception
            tro.Exception(ex)
            Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Runs the same query as the code overload of GetDataSet, with the same parameter handling, and
   ''' returns the filled DataSet. Only the prefix of the error message differs.
   ''' </summary>
   Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String) As clsDsProduct
      Using tro As New modPerformance.TraceObject
         Try
            Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"
            Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
               scmCommand.CommandTimeout = 60
               scmCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
               Using sdaAdapter As New SqlDataAdapter(scmCommand)
                  Dim dsData As New clsDsProduct
                  ' As with GetDataSet, a code that matches no product gives an empty Product
                  ' table, not an error.
                  sdaAdapter.Fill(dsData, "Product")
                  Return dsData
               End Using
            End Using
         Catch tae As Threading.ThreadAbortException
            tro.Exception(tae)
            Throw
         Catch ex As Exception
            tro.Exception(ex)
            ' The prefix names GetRecord, so a reported failure here can be told apart from the
            ' GetDataSet overload that runs the same query.
            Throw New ApplicationException("clsDbProduct.GetRecord: Error retrieving data from table ""Product"": " & ex.Message, ex)
         End Try
      End Using
   End Function

#End Region

End Class
