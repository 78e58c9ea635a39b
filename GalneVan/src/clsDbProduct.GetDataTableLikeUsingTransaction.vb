' Reads rows of the Product table through a connection and transaction that the caller supplies,
' and returns them as a clsDtProduct table or a clsDsProduct data set. All six methods select the
' same fixed column list and run it through a SqlDataAdapter with a 60-second timeout. Each method
' logs a failure on its TraceObject and rethrows it. Thread aborts pass through unchanged, and
' every other error is wrapped in an ApplicationException. The Like methods build a WHERE clause
' from the names and values of the SqlParameter objects they receive, the code methods filter on
' one product code, and the DataSet methods read the whole table. Each Sort variant appends an
' ORDER BY taken from caller text. The methods share no state, and nothing here closes or commits
' the caller's connection or transaction.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct

    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtProduct

        ' The trace object spans the whole body, so it is disposed after the result is returned or
        ' after an exception leaves. Every caught failure below is passed to its Exception method
        ' first.
        Using log As New modPerformance.TraceObject

            Try

                ' Build the query string
                Dim sbCommand As New System.Text.StringBuilder
                ' Holds one condition per parameter, in the order the parameters were given. The
                ' conditions are joined with AND, so a row must satisfy all of them.
                Dim aWhereClause As New List(Of String)
                Dim strCommand As String

                ' Fill matches result columns to the table's columns by name and, under the
                ' adapter's default schema action, adds any column it does not find. A column
                ' renamed here therefore changes where its values land in the returned table.
                sbCommand.Append("SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]")

                ' Build the WHERE clause
                For Each spmParam As SqlParameter In aspParams
                    ' The name check runs while the SQL is being built. Its exception is caught by
                    ' the general Catch below and wrapped, so the caller sees
                    ' "clsDbProduct.GetDataTable: Error retrieving data from table "Product":
                    ' Parameter name missing leading '@'..." with this exception as the
                    ' InnerException.
                    If spmParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    Else
                        ' Only a String value gets LIKE, so the caller puts any wildcards in the
                        ' value itself, such as "Rump%"; without a wildcard, LIKE compares the
                        ' whole text. Every other type, including DBNull and Nothing, takes the =
                        ' branch.
                        If TypeOf spmParam.Value Is String Then
                            ' Trim removes every '@' from both ends, so "@fldProductDescription"
                            ' becomes the column [fldProductDescription]. The untrimmed name stays
                            ' in the text as the placeholder that SqlClient binds.
                            aWhereClause.Add("[" & spmParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spmParam.ParameterName)
                        Else
                            aWhereClause.Add("[" & spmParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spmParam.ParameterName)
                        End If
                    End If
                Next
                ' When aspParams is empty this is skipped and the statement stays a plain SELECT
                ' of every row. Otherwise the conditions follow a single WHERE, separated by AND.
                If aWhereClause.Count > 0 Then
                    sbCommand.Append(" WHERE ")
                    sbCommand.Append(Join(aWhereClause.ToArray, " AND "))
                End If

                strCommand = sbCommand.ToString

                ' Build the SqlCommand
                Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlCommand default of 30, applies to the single
                    ' Fill call below.
                    scCommand.CommandTimeout = 60
                    ' The SqlParameter objects whose names were written into the WHERE text are
                    ' attached here, so every placeholder has its value by construction. A
                    ' SqlParameter can belong to only one SqlParameterCollection at a time, so
                    ' callers need fresh instances, not ones already attached to another command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Execute the query
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' When no rows match, the table comes back empty rather than Nothing.
                        Dim dtTable As New clsDtProduct
                        ' Fill opens the connection if it is closed and returns it to that state
                        ' afterwards. When stTransaction is set it must belong to scConnection. If
                        ' the connection has an active transaction, the command must carry it, or
                        ' SqlClient raises InvalidOperationException.
                        sdaAdapter.Fill(dtTable)
                        ' Returning from inside the Using blocks disposes the adapter, then the
                        ' command, then the trace object. The connection and the transaction are
                        ' left with the caller.
                        Return dtTable
                    End Using

                End Using
            Catch Ex As System.Threading.ThreadAbortException
                ' This catch must come before the general one, which would otherwise wrap the
                ' abort. Here the abort is logged and rethrown with its own type and stack.
                log.Exception(Ex)
                Throw
            Catch Ex As Exception
                log.Exception(Ex)
                ' Every other failure is logged and rethrown as an ApplicationException that
                ' carries the original message text and keeps the original as its InnerException.
                ' This includes SQL errors, timeouts and the '@' check above.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtProduct

        ' Same tracing scope as in GetDataTableLike: the trace object is disposed after the return
        ' or after the exception leaves.
        Using log As New modPerformance.TraceObject

            Try

                ' Build the query string
                Dim sbCommand As New System.Text.StringBuilder
                ' Collects the per-parameter conditions in parameter order, to be joined with AND.
                Dim aWhereClause As New List(Of String)
                Dim strCommand As String

                ' Same column list as the other queries, so a column change has to be made in each
                ' of them.
                sbCommand.Append("SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]")

                ' Build the WHERE clause
                For Each spmParam As SqlParameter In aspParams
                    ' A name without '@' fails here, before the ORDER BY text is added, whatever
                    ' strOrderBy contains.
                    If spmParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    Else
                        ' A String value uses LIKE with any wildcards the caller put in it;
                        ' numbers, booleans, dates, DBNull and Nothing all use =.
                        If TypeOf spmParam.Value Is String Then
                            ' Trimming '@' from both ends turns the parameter name into the
                            ' bracketed column name, and the untrimmed name stays as the bound
                            ' placeholder.
                            aWhereClause.Add("[" & spmParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spmParam.ParameterName)
                        Else
                            aWhereClause.Add("[" & spmParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spmParam.ParameterName)
                        End If
                    End If
                Next
                ' With no parameters, the ORDER BY comes straight after FROM [Product].
                If aWhereClause.Count > 0 Then
                    sbCommand.Append(" WHERE ")
                    sbCommand.Append(Join(aWhereClause.ToArray, " AND "))
                End If

                ' ORDER BY is appended unconditionally. When strOrderBy is Nothing or empty,
                ' (SELECT NULL) fills the clause: it is a constant, so the statement stays valid
                ' but the rows come back in no defined order.
                sbCommand.Append(" ORDER BY ")
                ' strOrderBy is appended as written, so it must be a valid SQL ORDER BY list such
                ' as "[fldProductDescription] ASC".
                sbCommand.Append(If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy))

                strCommand = sbCommand.ToString

                ' Build the SqlCommand
                Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' Same 60-second limit, covering the filtering and the sort together.
                    scCommand.CommandTimeout = 60
                    ' Each parameter named in the WHERE text is attached here. Instances already
                    ' owned by another command's collection cannot be added again.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Execute the query
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtProduct
                        ' Fill loads the sorted rows into the table in result order and leaves the
                        ' connection's open or closed state as it found it.
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using

                End Using
            Catch Ex As System.Threading.ThreadAbortException
                ' Kept ahead of the general catch so a thread abort is logged and rethrown rather
                ' than wrapped.
                log.Exception(Ex)
                Throw
            Catch Ex As Exception
                log.Exception(Ex)
                ' Wraps every other error, including invalid ORDER BY text reported by the server,
                ' with the original as its InnerException.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns the rows whose fldProductCode equals strfldProductCode exactly; no LIKE matching is
    ''' used. When nothing matches, the result is an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String) As clsDtProduct

        Using log As New modPerformance.TraceObject

            Try

                ' Build the query string
                Const strCommand As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"

                ' Build the SqlCommand
                Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' Same 60-second limit as the other reads.
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the parameter type from the String, so the code is sent
                    ' as nvarchar. A Nothing code leaves the value unset, which SqlClient reports
                    ' as a parameter that was not supplied, and that error reaches the caller
                    ' wrapped in the ApplicationException below.
                    scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    ' Execute the query
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtProduct
                        ' Fill adds the matching rows, or none, to the new table, using the
                        ' connection and transaction the caller passed in.
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using

                End Using
            Catch Ex As System.Threading.ThreadAbortException
                ' The thread abort is logged and rethrown unchanged. The general catch that
                ' follows would otherwise wrap it.
                log.Exception(Ex)
                Throw
            Catch Ex As Exception
                log.Exception(Ex)
                ' Every other error is logged, then rethrown as an ApplicationException that keeps
                ' the original message text and exception.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Runs the same query as GetDataTable with an ORDER BY added. strCommand is a variable rather
    ''' than a constant because the sort text is joined on at run time.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String) As clsDtProduct

        Using log As New modPerformance.TraceObject

            Try

                ' Build the query string
                Dim strCommand As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"
                ' Nothing or empty strOrderBy becomes (SELECT NULL), which keeps the ORDER BY
                ' syntactically valid without imposing an order. The sort affects the result only
                ' when more than one row shares the code.
                strCommand += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Build the SqlCommand
                Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' The timeout covers the server's filtering and sorting as one command.
                    scCommand.CommandTimeout = 60
                    ' The parameter name must match the @fldProductCode placeholder in the query
                    ' text. A Nothing code is reported by SqlClient as a missing parameter.
                    scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    ' Execute the query
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtProduct
                        ' Rows arrive in the order the ORDER BY produced, and the table is empty
                        ' when the code matches nothing.
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using

                End Using
            Catch Ex As System.Threading.ThreadAbortException
                ' Logged and rethrown as is, so a thread abort keeps its own type instead of
                ' becoming an ApplicationException.
                log.Exception(Ex)
                Throw
            Catch Ex As Exception
                log.Exception(Ex)
                ' The caller receives an ApplicationException whose InnerException is the original
                ' failure, such as an invalid sort expression.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Reads the entire Product table, with no filter or sort, into a new clsDsProduct.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsProduct

        Using log As New modPerformance.TraceObject

            Try
                ' With no WHERE clause, every row is loaded in one Fill, so the time taken grows
                ' with the table and is bounded only by the timeout below.
                Const strCommand As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' Build the SqlCommand
                Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' The 60-second limit applies to reading the whole table at once.
                    scCommand.CommandTimeout = 60

                    ' Execute the query
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsProduct
                        ' Passing "Product" makes Fill load the rows into the data set's table of
                        ' that name, creating that table if the data set does not already have
                        ' one. A different name would put the rows into a separate table.
                        sdaAdapter.Fill(dsDataSet, "Product")
                        ' The data set is returned even when the table has no rows; its "Product"
                        ' table is then empty.
                        Return dsDataSet
                    End Using

                End Using
            Catch Ex As System.Threading.ThreadAbortException
                ' The thread abort is logged and rethrown with its original type, ahead of the
                ' general wrap.
                log.Exception(Ex)
                Throw
            Catch Ex As Exception
                log.Exception(Ex)
                ' This message starts with GetDataSet. The original exception stays available as
                ' the InnerException.
                Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Reads every Product row into a new clsDsProduct and sorts it by the caller's ORDER BY text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsProduct

        Using log As New modPerformance.TraceObject

            Try
                ' Declared with Dim rather than Const, unlike in GetDataSet, because the ORDER BY
                ' is appended on the next line. A Nothing or empty strOrderBy becomes (SELECT
                ' NULL), which leaves the order undefined.
                Dim strCommand As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
                ' The ORDER BY text is appended as given and must be a valid SQL ordering list.
                strCommand += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Build the SqlCommand
                Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' The same 60-second limit covers the full read plus the sort.
                    scCommand.CommandTimeout = 60

                    ' Execute the query
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dsDataSet As New clsDsProduct
                        ' Fill puts the rows, in sorted order, into the data set table named
                        ' "Product", creating that table if needed.
                        sdaAdapter.Fill(dsDataSet, "Product")
                        Return dsDataSet
                    End Using

                End Using
            Catch Ex As System.Threading.ThreadAbortException
                ' Kept ahead of the general catch so a thread abort is not turned into an
                ' ApplicationException.
                log.Exception(Ex)
                Throw
            Catch Ex As Exception
                log.Exception(Ex)
                ' Every other failure, for example an invalid sort expression, is logged and
                ' rethrown wrapped, with the original kept as its InnerException.
                Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

End Class
