' Reads rows of the PRODUCT table into a caller's DataSet through six shared loaders that differ
' only in how they build the WHERE and ORDER BY clauses. Each loader assembles a SELECT over the
' same fixed column list and runs it on the caller's SqlConnection with a five-second command
' timeout. SqlDataAdapter.Fill then appends the result to a DataTable named "PRODUCT". The
' ParamArray overloads turn each SqlParameter's name into a column filter joined with AND, and the
' Like variants switch string values to LIKE, while the String overloads filter on fldProductCode
' alone. Failures are passed to a TraceObject and rethrown as ApplicationException, except thread
' aborts, which pass up unchanged.
Imports System.Data.SqlClient
Imports System.Collections.Generic

Partial Public NotInheritable Class clsDbPRODUCT

    ''' <summary>
    ''' Loads PRODUCT rows that match every supplied parameter by equality, or the whole table when
    ''' no parameter is passed. Calling Fill(ds, conn) with no further arguments binds here, while a
    ''' String third argument binds to the fldProductCode overload below. The connection may be open
    ''' or closed: the data adapter opens a closed one for the fill and closes it again, and it
    ''' leaves an open one open.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' The trace object lives for the whole call and is disposed on every exit, whether the
        ' method returns or throws.
        Using Trace As New TraceObject

            Try
                ' The column list is repeated in each loader, so a new PRODUCT column must be
                ' added to all six strings to appear in every loader's result.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' Holds one condition text per parameter, in the order the parameters were passed,
                ' so the WHERE clause follows the caller's argument order.
                Dim colCommands As New List(Of String)
                For Each spParameter As SqlParameter In aspParams

                    ' This check runs before any SQL is built. The parameter name doubles as the
                    ' column name, so it must carry the '@' that SQL Server expects on parameter
                    ' placeholders.
                    If spParameter.ParameterName.StartsWith("@") = False Then
                        ' This exception is thrown inside the Try, so the general handler below
                        ' catches it. The caller therefore receives it wrapped in a second
                        ' ApplicationException whose message repeats this text after the table
                        ' prefix.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' Trim removes every '@' from both ends of the name, not only the leading one,
                    ' and what remains must match a PRODUCT column exactly. For example,
                    ' @fldSpecieCode yields [fldSpecieCode] = @fldSpecieCode. A parameter whose
                    ' Value is DBNull still gets '=', which under SQL Server's default ANSI_NULLS
                    ' setting matches no row.
                    colCommands.Add("[" & spParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParameter.ParameterName)
                Next

                ' With no parameters the count is zero, so no WHERE is added and the query returns
                ' the whole table.
                If colCommands.Count > 0 Then
                    ' Two parameters @fldProductActive and @fldSpecieCode give WHERE
                    ' [fldProductActive] = @fldProductActive AND [fldSpecieCode] = @fldSpecieCode.
                    ' A row must satisfy every condition; this overload cannot express OR.
                    strSQL = strSQL & " WHERE " & Join(colCommands.ToArray, " AND ")
                End If

                ' The command is created on the caller's connection and disposed at the end of the
                ' block. Disposing the command does not dispose the connection, which stays the
                ' caller's to manage.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is in seconds, so a query running longer than five seconds
                    ' fails with a timeout error, which reaches the caller wrapped as an
                    ' ApplicationException.
                    scCommand.CommandTimeout = 5

                    ' The caller's SqlParameter objects are attached directly. ADO.NET lets a
                    ' parameter belong to only one command's collection, so each call needs its
                    ' own parameter objects rather than ones already added to another command.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        ' Fill appends rows to the DataTable named PRODUCT, creating that table if
                        ' the DataSet lacks one. Existing rows are kept, so filling the same
                        ' DataSet twice adds the rows again, unless the table has a primary key,
                        ' in which case matching rows are updated in place.
                        daDataAdapter.Fill(dsDataSet, "PRODUCT")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are caught ahead of the general handler so they are logged and
                ' rethrown as they are, instead of being wrapped in an ApplicationException below.
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                ' Every other error is wrapped with the table name in the message, including the
                ' '@' check above, SQL errors and timeouts. The original exception stays available
                ' as InnerException.
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Uses the same filtering as the equality Fill above and returns the rows in the order given
    ''' by strOrderBy. The order text sits before the connection in the signature because the
    ''' parameter list, as a ParamArray, must come last.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                Dim colCommands As New List(Of String)
                ' Builds the same AND-joined equality conditions as Fill, with the same '@' check
                ' and the same name-to-column rule.
                For Each spParameter As SqlParameter In aspParams

                    If spParameter.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    colCommands.Add("[" & spParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParameter.ParameterName)
                Next

                If colCommands.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(colCommands.ToArray, " AND ")
                End If

                ' strOrderBy is inserted into the SQL text as written, not as a parameter, so it
                ' must be valid ORDER BY syntax over PRODUCT's columns, for example
                ' [fldProductDescription] or [ProductPosSortOrder] DESC. An empty string leaves a
                ' bare ORDER BY, which SQL Server rejects, and that error surfaces wrapped by the
                ' handler below.
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        ' New rows are added in the order the server returns them, after any rows
                        ' the PRODUCT table in the DataSet already holds.
                        daDataAdapter.Fill(dsDataSet, "PRODUCT")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Works like Fill, except that string-valued parameters are matched with LIKE so callers can
    ''' pass patterns. No wildcards are added here; the caller puts '%' or '_' into the value
    ''' itself.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                Dim colCommands As New List(Of String)
                For Each spParameter As SqlParameter In aspParams

                    If spParameter.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' The choice rests on the runtime type of Value, not on SqlDbType. A parameter
                    ' typed NVarChar but holding an Integer gets '=', and a Value of Nothing or
                    ' DBNull is not a String, so it also gets '='.
                    If TypeOf spParameter.Value Is String Then
                        ' For example, @fldProductDescription with Value "BEEF%" yields
                        ' [fldProductDescription] LIKE @fldProductDescription, matching
                        ' descriptions that start with BEEF. By contrast, @fldProductActive with a
                        ' Boolean value stays [fldProductActive] = @fldProductActive.
                        colCommands.Add("[" & spParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        colCommands.Add("[" & spParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParameter.ParameterName)
                    End If
                Next

                ' As in Fill, an empty parameter list skips the WHERE clause and loads every row.
                If colCommands.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(colCommands.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PRODUCT")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                ' Failures are wrapped the same way as in Fill, so every loader here reports
                ' errors other than thread aborts as ApplicationException.
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Combines the LIKE handling of FillLike with the ORDER BY of FillSort. The WHERE clause is
    ''' completed before ORDER BY is appended, which is the clause order SQL Server requires.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                Dim colCommands As New List(Of String)
                For Each spParameter As SqlParameter In aspParams

                    If spParameter.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' Makes the same per-value choice as FillLike: String values give LIKE, and
                    ' every other value gives '='.
                    If TypeOf spParameter.Value Is String Then
                        colCommands.Add("[" & spParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        colCommands.Add("[" & spParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParameter.ParameterName)
                    End If
                Next

                If colCommands.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(colCommands.ToArray, " AND ")
                End If

                ' As in FillSort, the order text is used verbatim, and an empty value produces
                ' invalid SQL.
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    scCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PRODUCT")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Loads the product whose fldProductCode equals the given code, or no rows if none matches;
    ''' several rows can arrive only if the column holds duplicates. The filter is fixed in the SQL
    ''' text, so no parameter-name check is needed here.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal strfldProductCode As String)

        Using Trace As New TraceObject

            Try
                ' The WHERE clause is part of the constant and names the same @fldProductCode
                ' placeholder that the parameter below supplies, so renaming one requires renaming
                ' the other.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' AddWithValue infers the parameter type from the String and sends it as
                    ' NVarChar. A code of Nothing leaves the parameter without a value, which SQL
                    ' Server reports as a missing parameter, and that error arrives wrapped by the
                    ' handler below.
                    scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        ' The result is appended to the PRODUCT table like the other loaders'
                        ' results, so looking up several codes into one DataSet collects all of
                        ' them in that table.
                        daDataAdapter.Fill(dsDataSet, "PRODUCT")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' This is the sorted form of the code lookup. Because the filter is equality on one code, the
    ''' order only matters when more than one row shares that code.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal strfldProductCode As String)

        Using Trace As New TraceObject

            Try
                ' strOrderBy is concatenated after the fixed WHERE clause, so the same
                ' verbatim-syntax rule as in FillSort applies.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' The parameter is bound exactly as in the unsorted lookup. It is created
                    ' here, so no caller-supplied parameter object is attached to the command.
                    scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    Using daDataAdapter As New SqlDataAdapter(scCommand)
                        daDataAdapter.Fill(dsDataSet, "PRODUCT")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

End Class
