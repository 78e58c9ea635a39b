' Every method here reads rows from the Product table, always with the same full column list, and
' returns them in a new clsDsProduct filled into its "Product" table. Each method follows the same
' sequence: build the SELECT text, optionally add a WHERE clause derived from the names of the
' caller's SqlParameter objects, optionally add an ORDER BY, then run it through a SqlDataAdapter
' on the caller's connection with a 60-second timeout. The filtering methods differ only in
' whether string values are compared with LIKE or with equality. No state is kept between calls,
' and every call builds its own command, adapter and DataSet.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbProduct

  ''' <summary>
  ''' Returns every product row, sorted. strOrderBy is placed verbatim after ORDER BY, so it must be
  ''' a column list the Product table accepts, such as "[fldProductDescription], [fldProductCode]
  ''' DESC".
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsProduct
    ' The TraceObject is created per call and disposed when the Using block ends. That still
    ' happens when the inner Return leaves the block early or when an exception is rethrown.
    Using objTrace As New TraceObject
      Try
        ' When strOrderBy is Nothing or "", the statement ends in "ORDER BY (SELECT NULL)". This
        ' keeps the clause syntactically complete but imposes no sort, so row order is then
        ' whatever SQL Server returns. With strOrderBy "[fldProductCode]", the text ends in "FROM
        ' [Product] ORDER BY [fldProductCode]".
        Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' This overload takes no filter parameters, so the command carries no parameters and
        ' returns every row in the table.
        Using scmdSelect As New SqlCommand(strSQL, scConnection)
          ' CommandTimeout is in seconds and replaces the SqlCommand default of 30. A query
          ' running longer than this fails and reaches the general Catch below.
          scmdSelect.CommandTimeout = 60
          Using sdaSelect As New SqlDataAdapter(scmdSelect)

            Dim dataSet As New clsDsProduct
            ' If scConnection is closed, Fill opens it and closes it again afterwards; an already
            ' open connection is left open. A query matching nothing still returns the DataSet,
            ' just with an empty "Product" table.
            sdaSelect.Fill(dataSet, "Product")
            Return dataSet
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        ' ThreadAbortException is caught before the general Exception handler. It is passed to
        ' objTrace and rethrown unchanged with Throw, so it is never wrapped in an
        ' ApplicationException.
        objTrace.Exception(exp)
        Throw
      Catch exp As Exception
        ' Every other failure goes to objTrace and is rethrown as an ApplicationException. Its
        ' message gets a fixed prefix, and the original exception is kept as InnerException.
        ' Callers catching SqlException directly therefore will not see it at this level.
        objTrace.Exception(exp)
        Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & exp.Message, exp)
      End Try
    End Using

  End Function


  ''' <summary>
  ''' Each SqlParameter both supplies a value and names the column it filters. Its ParameterName
  ''' without the '@' becomes a bracketed column, and all conditions are ANDed as equality tests.
  ''' Calling with no parameters returns the whole table. Passing Nothing explicitly for the array
  ''' fails in the For Each and surfaces as the wrapped ApplicationException.
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct
    Using objTrace As New TraceObject
      Try

        ' Collects one "[column] = @name" condition per parameter, in the order the parameters
        ' were passed.
        Dim strWhere As New List(Of String)
        Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        For Each prmParam In aspParams
          ' The '@' check runs before anything is sent to the server. Because it is inside the
          ' Try, this ApplicationException is caught by the general handler below and rethrown
          ' wrapped, with the "Error retrieving data" prefix in front of this message.
          If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
          ' For example, a parameter named "@fldProductActive" yields "[fldProductActive] =
          ' @fldProductActive". The name must match a Product column exactly, or the server
          ' rejects the statement when Fill runs. A DBNull value still produces "=", which matches
          ' no rows under SQL Server's default ANSI_NULLS setting.
          strWhere.Add("[" & prmParam.ParameterName.Trim("@"c) & "] = " & prmParam.ParameterName)
        Next

        ' With zero parameters no WHERE is added. Two parameters join as "WHERE [a] = @a AND [b] =
        ' @b".
        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        Using scmdSelect As New SqlCommand(strSQL, scConnection)
          scmdSelect.CommandTimeout = 60
          ' The same parameter objects that named the columns are attached to the command, so
          ' every placeholder in the WHERE text has a value. A SqlParameter can belong to only one
          ' SqlParameterCollection, and disposing the command does not detach it. Callers
          ' therefore need new SqlParameter instances for each call.
          scmdSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmdSelect)
            Dim dataSet As New clsDsProduct
            sdaSelect.Fill(dataSet, "Product")
            ' The adapter, command and TraceObject are all disposed as this Return leaves their
            ' Using blocks.
            Return dataSet
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        ' This handler and the next behave as in GetDataSetSort above.
        objTrace.Exception(exp)
        Throw
      Catch exp As Exception
        objTrace.Exception(exp)
        Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & exp.Message, exp)
      End Try
    End Using

  End Function

  ''' <summary>
  ''' Combines the equality filter of GetDataSet with the ordering of GetDataSetSort. A call passing
  ''' only strOrderBy and a connection binds to the two-argument overload, because Visual Basic
  ''' prefers a method without an expanded ParamArray. That overload produces the same statement
  ''' anyway.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct
    Using objTrace As New TraceObject
      Try

        Dim strWhere As New List(Of String)
        Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        For Each prmParam In aspParams
          ' The same '@' rule as GetDataSet; a failure here is wrapped by the general Catch like
          ' any other error.
          If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
          strWhere.Add("[" & prmParam.ParameterName.Trim("@"c) & "] = " & prmParam.ParameterName)
        Next

        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        ' ORDER BY is appended only after the WHERE clause, because SQL requires that order. With
        ' "@fldProductActive" = True and strOrderBy "[fldProductDescription]", the tail reads
        ' "WHERE [fldProductActive] = @fldProductActive ORDER BY [fldProductDescription]".
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scmdSelect As New SqlCommand(strSQL, scConnection)
          scmdSelect.CommandTimeout = 60
          ' Every parameter needs to be a new instance not already held by another command's
          ' collection, as in GetDataSet.
          scmdSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmdSelect)
            Dim dataSet As New clsDsProduct
            sdaSelect.Fill(dataSet, "Product")
            Return dataSet
          End Using
        End Using

      Catch exp As Threading.ThreadAbortException
        objTrace.Exception(exp)
        Throw
      Catch exp As Exception
        objTrace.Exception(exp)
        Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & exp.Message, exp)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Works like GetDataSet, except that parameters holding strings are matched with LIKE. Callers
  ''' therefore control partial matching by putting SQL wildcards such as % or _ in the value
  ''' itself. A string without wildcards matches as a whole-value comparison.
  ''' </summary>
  Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct
    Using objTrace As New TraceObject
      Try

        Dim strWhere As New List(Of String)
        Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        For Each prmParam In aspParams
          If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
          ' The choice follows the runtime type of Value, not the parameter's SqlDbType. A
          ' parameter declared NVarChar whose Value is still Nothing or DBNull is therefore
          ' compared with "=", and any non-string value such as an Integer or Boolean always uses
          ' equality.
          If TypeOf prmParam.Value Is String Then
            ' For example, "@fldProductDescription" = "%beef%" yields "[fldProductDescription]
            ' LIKE @fldProductDescription", matching any description containing "beef". A value of
            ' "beef" alone matches only that exact description.
            strWhere.Add("[" & prmParam.ParameterName.Trim("@"c) & "] LIKE " & prmParam.ParameterName)
          Else
            ' Non-string values keep the plain equality used by GetDataSet.
            strWhere.Add("[" & prmParam.ParameterName.Trim("@"c) & "] = " & prmParam.ParameterName)
          End If
        Next

        If strWhere.Count > 0 Then
          ' Mixed conditions are ANDed in parameter order. Passing "%beef%" for
          ' fldProductDescription and True for fldProductActive gives "WHERE
          ' [fldProductDescription] LIKE @fldProductDescription AND [fldProductActive] =
          ' @fldProductActive".
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        Using scmdSelect As New SqlCommand(strSQL, scConnection)
          scmdSelect.CommandTimeout = 60
          ' The values bound here are the ones whose types chose LIKE or "=" above. Changing a
          ' parameter's Value type after this point does not rewrite the statement.
          scmdSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmdSelect)
            Dim dataSet As New clsDsProduct
            sdaSelect.Fill(dataSet, "Product")
            Return dataSet
          End Using
        End Using

      Catch exp As Threading.ThreadAbortException
        objTrace.Exception(exp)
        Throw
      Catch exp As Exception
        objTrace.Exception(exp)
        Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & exp.Message, exp)
      End Try
    End Using
  End Function


  ''' <summary>
  ''' The LIKE-on-strings filter of GetDataSetLike, followed by the same ORDER BY handling as
  ''' GetDataSetSort. An empty strOrderBy falls back to "(SELECT NULL)", which leaves the row order
  ''' unspecified.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct
    Using objTrace As New TraceObject
      Try

        Dim strWhere As New List(Of String)
        Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
        For Each prmParam In aspParams
          If Not prmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
          ' As in GetDataSetLike, only a String Value switches the condition to LIKE.
          If TypeOf prmParam.Value Is String Then
            strWhere.Add("[" & prmParam.ParameterName.Trim("@"c) & "] LIKE " & prmParam.ParameterName)
          Else
            strWhere.Add("[" & prmParam.ParameterName.Trim("@"c) & "] = " & prmParam.ParameterName)
          End If
        Next

        If strWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
        End If

        ' Appended after any WHERE text. With "%beef%" for fldProductDescription and strOrderBy
        ' "[fldProductCode] DESC", the statement ends "WHERE [fldProductDescription] LIKE
        ' @fldProductDescription ORDER BY [fldProductCode] DESC".
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scmdSelect As New SqlCommand(strSQL, scConnection)
          scmdSelect.CommandTimeout = 60
          scmdSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmdSelect)
            Dim dataSet As New clsDsProduct
            sdaSelect.Fill(dataSet, "Product")
            Return dataSet
          End Using
        End Using

      Catch exp As Threading.ThreadAbortException
        objTrace.Exception(exp)
        Throw
      Catch exp As Exception
        objTrace.Exception(exp)
        Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & exp.Message, exp)
      End Try
    End Using
  End Function


  ''' <summary>
  ''' Looks up rows by product code with a fixed WHERE clause, so no parameter-name mapping or '@'
  ''' check is involved. The result holds every row whose fldProductCode equals the argument, which
  ''' may be none.
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal strfldProductCode As String) As clsDsProduct
    Using objTrace As New TraceObject
      Try

        ' The filter text is fixed, so the argument only ever reaches the server as the bound
        ' value of @fldProductCode.
        Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"
        Using scmdSelect As New SqlCommand(strSQL, scConnection)
          scmdSelect.CommandTimeout = 60
          ' AddWithValue infers the SQL type from the .NET String, giving NVarChar. If
          ' strfldProductCode is Nothing, the parameter has no value to send. SQL Server then
          ' reports the parameter as not supplied, and that error is wrapped by the general Catch.
          scmdSelect.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
          Using sdaSelect As New SqlDataAdapter(scmdSelect)
            Dim dataSet As New clsDsProduct
            ' A code with no match is not an error: the caller gets a DataSet whose "Product"
            ' table has zero rows, and needs to check the row count rather than expect an
            ' exception.
            sdaSelect.Fill(dataSet, "Product")
            Return dataSet
          End Using
        End Using
      Catch exp As Threading.ThreadAbortException
        objTrace.Exception(exp)
        Throw
      Catch exp As Exception
        ' Every method in this class uses this same message text, so the InnerException is what
        ' tells which query failed and why.
        objTrace.Exception(exp)
        Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & exp.Message, exp)
      End Try
    End Using

  End Function

End Class
