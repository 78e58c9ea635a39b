' Loads rows of the PRODUCT table into a caller's DataSet, always into a DataTable named PRODUCT
' and with the same fixed column list in every method. Each method builds a SELECT string, runs it
' through a SqlCommand with a five-second timeout and lets a SqlDataAdapter fill the DataSet.
' FillLike and FillLikeSort turn each SqlParameter into a WHERE test named after that parameter,
' Fill and FillSort taking a product code filter on that one column, and the overloads taking a
' SqlConnection read the whole table over a connection the caller owns. The Sort variants append
' the caller's text after ORDER BY as given. Every method reports a failure through a TraceObject
' and rethrows it wrapped in an ApplicationException, except a thread abort, which passes through
' unchanged.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPRODUCT

    ''' <summary>
    ''' Fills the PRODUCT table of dsDataSet with the rows that match every parameter at once, over
    ''' its own connection built from g_strConnectionString. Each parameter name, minus its '@',
    ''' must be a column of PRODUCT, because it is written into the SQL text as that column. With no
    ''' parameters no WHERE clause is added and the whole table is read. SqlDataAdapter.Fill adds
    ''' rows to a PRODUCT table already in the DataSet (merging by primary key if one is set) rather
    ''' than replacing it, so repeated calls accumulate rows.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                                    ByVal ParamArray aspParams As SqlParameter())

        ' The TraceObject spans the whole call so that both catch blocks can report an exception
        ' through it before rethrowing.
        Using trace = New TraceObject()

            Try
                ' Build SQL
                Dim SelectSQL As String
                ' Holds one test per parameter; they are joined with AND below, so a row must pass
                ' all of them to be returned.
                Dim TestValues As New List(Of String)()
                ' The column list is the same in all six methods; a column added here must be
                ' added to each of them so the DataTable has the same shape whichever method
                ' filled it.
                SelectSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                ' Add the WHERE clause
                For Each sp As SqlParameter In aspParams
                    ' A name without '@' would produce a test such as [fldProductCode] =
                    ' fldProductCode, comparing the column with itself instead of with a value, so
                    ' it is refused. The throw happens inside the Try, so the caller receives it
                    ' wrapped by the general catch, with the message "clsDbPRODUCT.Fill: Error
                    ' retrieving data from table "PRODUCT": Parameter name missing leading '@'.
                    ' Parameter: fldProductCode".
                    If (sp.ParameterName.StartsWith("@") = False) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' The type of the value picks the operator: a String value gets LIKE, so the
                    ' caller may put SQL wildcards such as % or _ in it, while any other value
                    ' (numbers, booleans, DBNull.Value) gets an exact =. For example
                    ' @fldProductDescription = "Beef%" gives [fldProductDescription] LIKE
                    ' @fldProductDescription.
                    If TypeOf sp.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so '@fldSpecieCode' becomes
                        ' the column [fldSpecieCode].
                        TestValues.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' Under SQL Server's default ANSI_NULLS setting a comparison with =
                        ' against NULL is never true, so a DBNull.Value parameter removes every
                        ' row instead of selecting rows whose column is null.
                        TestValues.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                ' Worked example: parameters @fldProductDescription = "Beef%" and
                ' @fldProductActive = True give " WHERE [fldProductDescription] LIKE
                ' @fldProductDescription AND [fldProductActive] = @fldProductActive". With an
                ' empty array the count is 0 and the unfiltered SELECT is used.
                If TestValues.Count > 0 Then
                    SelectSQL = SelectSQL & " WHERE " & String.Join(" AND ", TestValues.ToArray())
                End If

                ' Open connection
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' The connection is opened before the adapter runs; SqlDataAdapter.Fill leaves
                    ' an already open connection open, and the Using block closes and disposes it
                    ' on every path, including exceptions.
                    scConnection.Open()

                    'create command and add parameters
                    Using scCommand As SqlCommand = New SqlCommand(SelectSQL, scConnection)
                        ' CommandTimeout is in seconds, so a query running longer than five
                        ' seconds fails with a SqlException, which the general catch wraps.
                        scCommand.CommandTimeout = 5
                        ' The caller's own SqlParameter objects are attached to this command, and
                        ' a SqlParameter can belong to only one parameter collection, so callers
                        ' should build new parameter objects for each call rather than pass the
                        ' same ones again.
                        scCommand.Parameters.AddRange(aspParams)

                        ' create the DataAdapter
                        Using adpAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            ' fill dataset
                            adpAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using

                    End Using
                    ' Closing here releases the connection as soon as the fill finishes; the Using
                    ' still disposes it if anything before this line throws.
                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                ' A thread abort is reported and rethrown as it is, so it keeps its type; the
                ' general catch below would otherwise wrap it in an ApplicationException.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Every other failure, including the missing-'@' check above, is reported and
                ' rethrown as an ApplicationException that keeps the original as InnerException
                ' and appends its message. All six methods use the same message prefix, so the
                ' InnerException's stack trace shows which one failed.
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Works as FillLike, then appends ORDER BY with strOrderBy so the rows reach the DataTable in
    ''' that order. strOrderBy is placed in the SQL text as given, not bound as a parameter, so it
    ''' must be a valid ORDER BY list of PRODUCT columns such as "[fldProductDescription] DESC"; an
    ''' empty string leaves a bare ORDER BY that SQL Server rejects, which reaches the caller as an
    ''' ApplicationException.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                                    ByVal ParamArray aspParams As SqlParameter())

        Using trace = New TraceObject()
            Try
                ' Build SQL
                Dim SelectSQL As String
                Dim TestValues As New List(Of String)()
                SelectSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                ' Add the WHERE clause
                For Each sp As SqlParameter In aspParams
                    ' Same check as FillLike; it runs before ORDER BY is appended and before any
                    ' connection is opened, so a bad name fails without a database round trip.
                    If (sp.ParameterName.StartsWith("@") = False) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' String values still get LIKE and others =, exactly as in FillLike, so both
                    ' methods select the same rows for the same parameters and differ only in
                    ' order.
                    If TypeOf sp.Value Is String Then
                        TestValues.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        TestValues.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If TestValues.Count > 0 Then
                    SelectSQL = SelectSQL & " WHERE " & String.Join(" AND ", TestValues.ToArray())
                End If

                ' Appended even when no WHERE was built: with no parameters and strOrderBy
                ' "[fldProductCode]" the query ends "FROM [PRODUCT] ORDER BY [fldProductCode]".
                ' ORDER BY must follow the WHERE clause, which is why it is added only after the
                ' loop has finished.
                SelectSQL = SelectSQL & " ORDER BY " & strOrderBy

                ' Open connection
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'create command and add parameters
                    Using scCommand As SqlCommand = New SqlCommand(SelectSQL, scConnection)
                        ' As in FillLike, the limit is five seconds and the caller's parameter
                        ' objects are attached directly, so their names must match the @ names
                        ' written into the WHERE text.
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        ' create the DataAdapter
                        Using adpAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            ' fill dataset
                            adpAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                ' Reported before rethrowing so the abort is traced even though it is not wrapped.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Loads the product whose fldProductCode equals strfldProductCode, using an exact = test
    ''' rather than LIKE, so % or _ in the code are matched literally. When no row matches, the
    ''' DataTable simply gains no rows and nothing is thrown, so callers must check the row count
    ''' themselves.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal strfldProductCode As String)

        Using trace = New TraceObject()
            Try
                ' Build SQL
                Dim SelectSQL As String
                ' The filter is fixed in the text and bound through @fldProductCode, so the code
                ' value itself is never part of the SQL string.
                SelectSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"

                ' Open connection
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'create command and add parameters
                    Using scCommand As SqlCommand = New SqlCommand(SelectSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' AddWithValue infers the parameter type from the value, so a String is
                        ' sent as nvarchar with its size taken from the value's length.
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                        ' create the DataAdapter
                        Using adpAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            ' fill dataset
                            adpAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Same single-code lookup as Fill, with strOrderBy appended after the WHERE clause as given.
    ''' Only rows sharing one code can be returned, so the order matters only when fldProductCode is
    ''' not unique in PRODUCT.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal strfldProductCode As String)

        Using trace = New TraceObject()
            Try
                ' Build SQL
                Dim SelectSQL As String
                ' The ORDER BY text is joined on after the fixed WHERE, so strOrderBy must hold
                ' only the sort list; for example "[fldProductDescription]" gives "... WHERE
                ' [fldProductCode] = @fldProductCode ORDER BY [fldProductDescription]".
                SelectSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode ORDER BY " & strOrderBy

                ' Open connection
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'create command and add parameters
                    Using scCommand As SqlCommand = New SqlCommand(SelectSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                        ' create the DataAdapter
                        Using adpAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            ' fill dataset
                            adpAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Reads every row of PRODUCT over a connection the caller supplies, so several reads can share
    ''' one connection. The connection is neither opened nor closed here: SqlDataAdapter.Fill opens
    ''' a closed connection and closes it again afterwards, and leaves an open one open. The caller
    ''' keeps ownership and must dispose it.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

        Using trace = New TraceObject()
            Try
                ' Build SQL
                Dim SelectSQL As String
                SelectSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                'create command
                Using scCommand As SqlCommand = New SqlCommand(SelectSQL, scConnection)
                    ' Only the command and adapter are in Using blocks; scConnection is not, so
                    ' disposing them leaves the caller's connection usable for the next call.
                    scCommand.CommandTimeout = 5

                    ' create the DataAdapter
                    Using adpAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        ' fill dataset
                        adpAdapter.Fill(dsDataSet, "PRODUCT")
                    End Using

                End Using

            Catch ex As ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                ' A failed query does not dispose the caller's connection, since it was never
                ' placed in a Using block here; the failure is wrapped as in the other methods.
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Whole-table read over the caller's connection, as in the Fill overload taking a
    ''' SqlConnection, but ordered by strOrderBy. With no WHERE clause the ORDER BY follows FROM
    ''' [PRODUCT] directly; for example "[ProductPosSortOrder], [fldProductDescription]" sorts by
    ''' ProductPosSortOrder and then by description among equal values.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

        Using trace = New TraceObject()
            Try
                ' Build SQL
                Dim SelectSQL As String
                SelectSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] ORDER BY " & strOrderBy

                'create command
                Using scCommand As SqlCommand = New SqlCommand(SelectSQL, scConnection)
                    ' The five-second limit covers sorting the whole table on the server as well
                    ' as reading it.
                    scCommand.CommandTimeout = 5

                    ' create the DataAdapter
                    Using adpAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                        ' fill dataset
                        adpAdapter.Fill(dsDataSet, "PRODUCT")
                    End Using

                End Using

            Catch ex As ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Wraps as every other method does; a bad strOrderBy, such as an unknown column,
                ' reaches the caller this way as an ApplicationException whose InnerException is
                ' the SqlException.
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
