Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProduct

#Region "Get, Fill"

    ''' <summary>
    ''' Returns the Product rows whose columns equal the given parameters, read on the caller's
    ''' connection and transaction. A new clsDsProduct is always built, so when nothing matches the
    ''' "Product" table is empty rather than Nothing.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection,
                                ByVal stTransaction As SqlTransaction,
                                ByVal ParamArray aspParams As SqlParameter()) As clsDsProduct
        ' The body sits inside a TraceObject from modPerformance. The code calls only its
        ' Exception method, in the two handlers below. The Using disposes it on every exit,
        ' including after a rethrow.
        Using objTrace As New modPerformance.TraceObject
            ' The Try covers building the SQL as well as running it. So the ApplicationException
            ' for a name without '@' is caught by the general handler below, logged, and wrapped
            ' again, with the original message after the table text.
            Try
                Dim _strSQL As String
                Dim p As SqlParameter
                ' This list gets one "column operator parameter" fragment per entry of aspParams,
                ' in the order the caller passed them. The WHERE text follows that argument order.
                Dim lstClauses As New List(Of String)

                ' Each method holds its own copy of this column list. The copies are identical, so
                ' every method returns the same columns in the same order.
                _strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' A call with no parameter arguments gets an empty array, so the loop is skipped
                ' and the query is unfiltered. A Nothing array or a Nothing element fails with a
                ' NullReferenceException here. The general handler then logs and wraps it.
                For Each p In aspParams
                    ' The parameter name doubles as the column name. It must start with '@', and
                    ' the rest must be an exact Product column.
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' Trim strips every '@' at either end. For example, "@fldProductCode" yields
                    ' "[fldProductCode] = @fldProductCode".
                    lstClauses.Add("[" & p.ParameterName.Trim(CChar("@")) & "] = " & p.ParameterName)
                Next

                ' Clauses are joined with AND, so a row must match every parameter. With no
                ' parameters there is no WHERE, and the whole table comes back.
                If lstClauses.Count > 0 Then _strSQL = _strSQL & " WHERE " & Join(lstClauses.ToArray, " AND ")

                ' stTransaction may be Nothing. If the connection has a pending local transaction,
                ' SqlClient requires that same transaction here or the command fails.
                Using scCommand As New SqlCommand(_strSQL, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlClient default of thirty.
                    scCommand.CommandTimeout = 60

                    ' A SqlParameter can belong to only one parameter collection. The objects
                    ' passed in therefore cannot be handed to another command afterwards.
                    scCommand.Parameters.AddRange(aspParams)

                    ' The adapter uses scCommand as its SelectCommand. It is disposed before the
                    ' command, and the outer Using disposes the command.
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' Assigning to the function name sets the return value before the query
                        ' runs. If Fill then throws, the handlers throw too, so a partly filled
                        ' set never reaches the caller.
                        GetRecord = New clsDsProduct
                        ' If the connection is closed, Fill opens it for the query and closes it
                        ' again. An open connection is left open.
                        daAdapter.Fill(GetRecord, "Product")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' The abort is logged and rethrown unchanged instead of being wrapped. The runtime
                ' would raise it again at the end of the handler anyway.
                objTrace.Exception(ex)
                ' A bare Throw keeps the original stack trace of the abort.
                Throw
            Catch ex As Exception
                ' Both handlers pass the exception to objTrace before leaving. A failure is
                ' recorded here even when the caller only sees the wrapped exception.
                objTrace.Exception(ex)
                ' Any other failure is logged and wrapped with the table name in the message. The
                ' original exception stays as InnerException.
                Throw New ApplicationException("clsDbProduct.GetRecord: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection,
                                ByVal stTransaction As SqlTransaction,
                                ByVal ParamArray aspParams As SqlParameter()) As clsDsProduct
        ' The same trace wrapper as GetRecord. It is disposed however the method exits.
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim _strSQL As String
                Dim p As SqlParameter
                ' This list gets one LIKE or "=" fragment per parameter, in the order passed.
                Dim lstClauses As New List(Of String)

                ' The same column list as GetRecord, so both methods load identically shaped
                ' "Product" tables.
                _strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' An empty parameter array skips the loop and returns the whole table, as in
                ' GetRecord.
                For Each p In aspParams
                    ' The naming rule is the same as GetRecord's: the text after '@' must be a
                    ' Product column. A bad name is caught by the general handler below and
                    ' wrapped.
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' Only a String value turns the clause into LIKE. Numbers, dates, booleans and
                    ' DBNull still compare with "=". Inside a string, %, _ and [ act as wildcards,
                    ' so they must be bracketed to be matched literally.
                    If TypeOf p.Value Is String Then
                        ' The test looks at the .NET type of the value set before the call, not at
                        ' the column type. A code held as the String "123" still produces LIKE,
                        ' and it matches only the text 123 because it has no wildcard.
                        lstClauses.Add("[" & p.ParameterName.Trim(CChar("@")) & "] LIKE " & p.ParameterName)
                    Else
                        ' Values that are not Strings land here. That includes a Value left as
                        ' Nothing, since TypeOf Nothing Is String is False.
                        lstClauses.Add("[" & p.ParameterName.Trim(CChar("@")) & "] = " & p.ParameterName)
                    End If
                Next

                ' For example, "@fldProductDescription" with a String and "@fldProductActive" with
                ' a Boolean give "WHERE [fldProductDescription] LIKE @fldProductDescription AND
                ' [fldProductActive] = @fldProductActive".
                If lstClauses.Count > 0 Then _strSQL = _strSQL & " WHERE " & Join(lstClauses.ToArray, " AND ")

                ' This takes the caller's connection and transaction as GetRecord does. A pending
                ' local transaction on that connection must be the one passed in.
                Using scCommand As New SqlCommand(_strSQL, scConnection, stTransaction)
                    ' The sixty-second limit matches the other methods here.
                    scCommand.CommandTimeout = 60

                    ' The names in the SQL text and in the collection both come from
                    ' ParameterName, so each placeholder finds its value. A parameter cannot be
                    ' added here if it already belongs to another command's collection.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' A fresh set is built before the query, so no match gives an empty
                        ' "Product" table, not Nothing.
                        GetRecordLike = New clsDsProduct
                        ' A closed connection is opened and closed again by Fill. An open one
                        ' stays open for the caller.
                        daAdapter.Fill(GetRecordLike, "Product")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' An abort is logged and rethrown as it is, the same as in GetRecord.
                objTrace.Exception(ex)
                ' A bare Throw keeps the original stack trace.
                Throw
            Catch ex As Exception
                ' Every other failure is logged before it is wrapped.
                objTrace.Exception(ex)
                ' The original exception is kept as InnerException. Its message is appended after
                ' the table text.
                Throw New ApplicationException("clsDbProduct.GetRecord: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads every Product row into the "Product" table of the given set, using a connection of its
    ''' own. Rows already in that table are kept. New rows are appended, or they refresh existing
    ''' rows when the table has a primary key they match.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' The same trace wrapper as the other methods. It is disposed on every exit.
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim _strSQL As String

                ' There is no WHERE clause, so every Product row is read. The column list is the
                ' same as the other methods'.
                _strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' The connection is opened and disposed here, so this read never joins a caller's
                ' transaction.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened explicitly. Fill leaves an open connection open, so
                    ' the Close below is what ends it on success.
                    scConnection.Open()

                    ' No transaction is passed, so the command runs outside any transaction the
                    ' caller holds on another connection.
                    Using scCommand As New SqlCommand(_strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The adapter is disposed before the command and the connection, in
                        ' reverse order of creation.
                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ' If dsDataSet has no "Product" table, the adapter's default schema
                            ' action creates one from the result columns. If the table exists,
                            ' rows are added to it as the summary describes.
                            daAdapter.Fill(dsDataSet, "Product")
                        End Using
                    End Using

                    ' If an exception is thrown first, this line is skipped. The connection's
                    ' Using still disposes it, which also closes it.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' An abort is logged and rethrown unchanged.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Other failures are logged before the wrapping throw.
                objTrace.Exception(ex)
                ' Errors are wrapped with the table name, and the original is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row ordered by strOrderBy. The sort text is pasted into the SQL as it stands; it
    ''' is not sent as a parameter.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        ' The same trace wrapper as the other methods.
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim _strSQL As String

                ' Only letters, digits, underscores, brackets, dots, commas and whitespace pass,
                ' e.g. "[fldProductDescription], fldProductCode DESC". Quotes, semicolons, hyphens
                ' and parentheses are rejected. Nothing or an empty string also fails, because at
                ' least one character is required.
                If Not Regex.IsMatch(If(strOrderBy, ""), "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

                ' The check only limits characters, so a misspelled column passes it and then
                ' fails at the server as the wrapped error below.
                _strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] ORDER BY " & strOrderBy

                ' A connection of its own, as in the unsorted Fill, so this read joins no caller
                ' transaction.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' It is opened explicitly and closed below, so Fill does not open or close it.
                    scConnection.Open()

                    ' There are no parameters here. The only caller text in the statement is the
                    ' checked sort.
                    Using scCommand As New SqlCommand(_strSQL, scConnection)
                        ' The sixty-second limit is the same as in the other methods.
                        scCommand.CommandTimeout = 60

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ' Rows arrive in the requested order and are appended in that order.
                            ' If the table already holds rows, the new ones follow them. Rows that
                            ' refresh keyed rows stay where they were, so the table as a whole
                            ' need not be sorted.
                            daAdapter.Fill(dsDataSet, "Product")
                        End Using
                    End Using

                    ' This line is skipped on an exception. The connection's Using disposes it in
                    ' that case.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' An abort is logged and rethrown as it is.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, including a rejected sort, is logged here before it is
                ' wrapped.
                objTrace.Exception(ex)
                ' The original exception, such as a server error for an unknown sort column, stays
                ' as InnerException.
                Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Filtered form of Fill. Each parameter adds an equality clause joined with AND, under the
    ''' same naming rule as GetRecord, and rows are added to the given set in the same way.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet,
              ByVal ParamArray aspParams As SqlParameter())
        ' The same trace wrapper as the other methods.
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim _strSQL As String
                Dim p As SqlParameter
                ' This list gets one equality fragment per parameter, in the order passed.
                Dim lstClauses As New List(Of String)

                ' The same column list as the other methods, so the "Product" table it fills has
                ' the same shape.
                _strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' No parameters means no WHERE, and the call then reads the whole table like the
                ' parameterless Fill.
                For Each p In aspParams
                    ' A name without '@' throws inside the Try. The general handler then logs and
                    ' wraps it.
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' Trim removes '@' from both ends. For example, "@fldProductCode" gives
                    ' "[fldProductCode] = @fldProductCode". Unlike GetRecordLike, string values
                    ' are also compared with "=".
                    lstClauses.Add("[" & p.ParameterName.Trim(CChar("@")) & "] = " & p.ParameterName)
                Next

                ' For example, two parameters give "WHERE [a] = @a AND [b] = @b", so a row must
                ' match both.
                If lstClauses.Count > 0 Then _strSQL = _strSQL & " WHERE " & Join(lstClauses.ToArray, " AND ")

                ' The read runs on a separate connection. Under the default isolation, rows the
                ' caller has changed in an uncommitted transaction are not seen in their new
                ' state, and the read can wait on that transaction's locks.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(_strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The caller's parameter objects are attached to this command. They cannot
                        ' be added to another command's collection afterwards.
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ' Filtered rows are appended, or they refresh rows that match on the
                            ' table's primary key. Rows already in the table that fail the filter
                            ' are left in place.
                            daAdapter.Fill(dsDataSet, "Product")
                        End Using
                    End Using

                    ' On an exception this line is skipped, and the connection's Using disposes it
                    ' instead.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' An abort is logged and rethrown unchanged.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Other failures are logged before they are wrapped.
                objTrace.Exception(ex)
                ' The original exception is kept as InnerException.
                Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the equality filter with a checked sort, on a connection of its own.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String,
              ByVal ParamArray aspParams As SqlParameter())
        ' The same trace wrapper as the other methods.
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim _strSQL As String
                Dim p As SqlParameter
                ' This list gets one equality fragment per parameter, in the order passed.
                Dim lstClauses As New List(Of String)

                ' The same column list as the other methods.
                _strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' The parameter names are checked before the sort text. A call with both a bad
                ' name and a bad sort reports the name.
                For Each p In aspParams
                    ' A failure here is caught by the general handler below and wrapped.
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' The clause has the same form as in the filtered Fill: "[column] = @column".
                    lstClauses.Add("[" & p.ParameterName.Trim(CChar("@")) & "] = " & p.ParameterName)
                Next

                ' With no parameters there is no WHERE, and ORDER BY follows FROM directly.
                If lstClauses.Count > 0 Then _strSQL = _strSQL & " WHERE " & Join(lstClauses.ToArray, " AND ")

                ' The sort text is checked before it is appended. Only text that passed the same
                ' character rule as the unfiltered FillSort ever reaches the statement.
                If Not Regex.IsMatch(If(strOrderBy, ""), "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

                ' ORDER BY has to follow WHERE, so the filter clauses are built first. For
                ' example, one parameter "@fldProductActive" gives "... WHERE [fldProductActive] =
                ' @fldProductActive ORDER BY fldProductCode".
                _strSQL = _strSQL & " ORDER BY " & strOrderBy

                ' A connection of its own, as in the other Fill methods, so no caller transaction
                ' is joined.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' It is opened explicitly, so Fill leaves it open until the Close below.
                    scConnection.Open()

                    ' No transaction is passed to the command.
                    Using scCommand As New SqlCommand(_strSQL, scConnection)
                        ' The sixty-second limit is the same as in the other methods.
                        scCommand.CommandTimeout = 60

                        ' The parameters are attached after the text is final. Each placeholder
                        ' came from the same ParameterName.
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(scCommand)
                            ' Rows come back filtered and sorted and are appended in that order.
                            ' Rows that refresh keyed rows keep their earlier position.
                            daAdapter.Fill(dsDataSet, "Product")
                        End Using
                    End Using

                    ' This line is skipped on an exception, and the connection's Using closes it
                    ' by disposing it.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' An abort is logged and rethrown unchanged.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Other failures, including a rejected sort or name, are logged before they are
                ' wrapped.
                objTrace.Exception(ex)
                ' The original exception is kept as InnerException, with its message after the
                ' table text.
                Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
