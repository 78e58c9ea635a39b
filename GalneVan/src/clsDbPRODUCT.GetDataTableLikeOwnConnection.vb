' Reads rows of the PRODUCT table into a new clsDtPRODUCT, each call opening its own SQL Server
' connection from g_strConnectionString and releasing it before returning. The ParamArray methods
' turn each SqlParameter name into a test on the column of the same name, either equality or, in
' the Like variants, LIKE for string values, and join the tests with AND. The String overloads
' filter on fldProductCode alone, and the Sort variants append the caller's text after ORDER BY.
' Every method hands failures to a modPerformance.TraceObject, rethrows thread aborts unchanged
' and wraps other exceptions in an ApplicationException.
Partial Public NotInheritable Class clsDbPRODUCT
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPRODUCT

        Using tmpTrace As New modPerformance.TraceObject
            Dim dt As clsDtPRODUCT
            Try
                'Instantiate a list of parameter names. This will contain a list of name value pairs
                Dim lstNameValuePairs As New List(Of String)
                'Create retrieval statement base
                Dim strSelectStatement As String = _
                    "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' For parameters "@fldProductCode" and "@fldProductActive", the list becomes
                ' "[fldProductCode] = @fldProductCode" and "[fldProductActive] =
                ' @fldProductActive". These are later joined into "WHERE ... AND ...", so every
                ' parameter must match for a row to be returned.
                For Each tmpSqlParameter In aspParams
                    'Create a name value pair 
                    'check for expected Name.
                    If Not tmpSqlParameter.ParameterName.StartsWith("@") Then
                        ' This throw is inside the Try, so the general catch below wraps it again.
                        ' The caller receives an outer ApplicationException whose inner exception
                        ' carries this message.
                        Throw New System.ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & _
                            tmpSqlParameter.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@fldProductCode" yields the
                    ' column "[fldProductCode]". The parameter itself keeps its original name,
                    ' because the placeholder in the text must match the name sent in Parameters.
                    lstNameValuePairs.Add( _
                        "[" & tmpSqlParameter.ParameterName.Trim(New Char() {"@"c}) & _
                        "] = " & tmpSqlParameter.ParameterName)
                Next
                'Add the WHERE clause to the statement
                If lstNameValuePairs.Count > 0 Then
                    'Append the where clause to the statement
                    strSelectStatement &= " WHERE " & Join(lstNameValuePairs.ToArray, " AND ")
                End If
                ' A new connection is created for each call. The Using block disposes it even when
                ' Open, Fill or the timeout throws, so no connection outlives the method.
                Using cnTDB As New SqlClient.SqlConnection(g_strConnectionString)
                    'Open connection
                    cnTDB.Open()
                    'Create command
                    Using cmTDB As New SqlClient.SqlCommand(strSelectStatement, cnTDB)
                        'Set a timeout preventing sql resources being tied up when something bad occurs.
                        cmTDB.CommandTimeout = 5
                        'Add parameters
                        cmTDB.Parameters.AddRange(aspParams)
                        'Fill the columns in the dataset
                        Using adapter As New SqlClient.SqlDataAdapter(cmTDB)
                            ' The table is created only after the connection and command are
                            ' ready. dt therefore holds a value at the Return below only when Fill
                            ' was reached and did not throw; every other path leaves through a
                            ' Throw.
                            dt = New clsDtPRODUCT
                            ' Because the connection is already open, Fill leaves it open and the
                            ' explicit Close afterwards releases it. Result columns are matched by
                            ' name to the table's columns. Zero matching rows leave the new table
                            ' empty.
                            adapter.Fill(dt)
                        End Using
                    End Using
                    'Close sql connection
                    cnTDB.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' The more specific ThreadAbortException catch must come before the general one.
                ' Otherwise an abort would be traced and wrapped like an ordinary error instead of
                ' being rethrown as is.
                tmpTrace.Exception(ex)
                'This will be thrown when the application is shutting down.
                Throw
            Catch ex As Exception
                ' Covers validation failures, connection errors, SQL errors from bad column names,
                ' and timeouts after the 5 second CommandTimeout.
                tmpTrace.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended so
                ' the cause still shows in a single log line.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            'Return the filled data table
            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Same filtering as GetDataTable, but the statement ends in " ORDER BY " followed by
    ''' strOrderBy exactly as given. strOrderBy must therefore be valid SQL ordering text, for
    ''' example "[fldProductDescription] DESC". An empty string leaves a bare ORDER BY, which the
    ''' server rejects; that error comes back wrapped in an ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPRODUCT

        Using tmpTrace As New modPerformance.TraceObject
            Dim dt As clsDtPRODUCT
            Try
                'Instantiate a list of parameter names. This will contain a list of name value pairs
                Dim lstNameValuePairs As New List(Of String)
                'Create retrieval statement base
                Dim strSelectStatement As String = _
                    "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' Each parameter adds one equality test ANDed with the others. The ORDER BY is
                ' appended after the WHERE clause, because SQL requires that order.
                For Each tmpSqlParameter In aspParams
                    'Create a name value pair 
                    'check for expected Name.
                    If Not tmpSqlParameter.ParameterName.StartsWith("@") Then
                        ' Raised inside the Try, so the caller sees it as the inner exception of
                        ' the wrapped ApplicationException.
                        Throw New System.ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & _
                            tmpSqlParameter.ParameterName)
                    End If
                    ' "@fldProductTypeID" becomes "[fldProductTypeID] = @fldProductTypeID". Only
                    ' the name is written into the SQL text; the value travels as a parameter.
                    lstNameValuePairs.Add( _
                        "[" & tmpSqlParameter.ParameterName.Trim(New Char() {"@"c}) & _
                        "] = " & tmpSqlParameter.ParameterName)
                Next
                'Add the WHERE clause to the statement
                If lstNameValuePairs.Count > 0 Then
                    'Append the where clause to the statement
                    strSelectStatement &= " WHERE " & Join(lstNameValuePairs.ToArray, " AND ")
                End If
                'Add the Order By Statement
                strSelectStatement &= " ORDER BY " & strOrderBy
                ' Each call opens its own connection, and Using guarantees disposal on every exit
                ' path.
                Using cnTDB As New SqlClient.SqlConnection(g_strConnectionString)
                    'Open connection
                    cnTDB.Open()
                    'Create command
                    Using cmTDB As New SqlClient.SqlCommand(strSelectStatement, cnTDB)
                        'Set a timeout preventing sql resources being tied up when something bad occurs.
                        cmTDB.CommandTimeout = 5
                        'Add parameters
                        cmTDB.Parameters.AddRange(aspParams)
                        'Fill the columns in the dataset
                        Using adapter As New SqlClient.SqlDataAdapter(cmTDB)
                            ' The new table is assigned only on the success path, so the Return
                            ' after End Try never sees an unfilled table.
                            dt = New clsDtPRODUCT
                            ' Rows arrive in the order set by strOrderBy. The connection stays
                            ' open after Fill because it was already open when Fill started.
                            adapter.Fill(dt)
                        End Using
                    End Using
                    'Close sql connection
                    cnTDB.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are traced and then rethrown unwrapped. This catch has to stay
                ' ahead of the general Exception catch.
                tmpTrace.Exception(ex)
                'This will be thrown when the application is shutting down.
                Throw
            Catch ex As Exception
                ' Records any other failure, including the '@' check above, before it is wrapped.
                tmpTrace.Exception(ex)
                ' The original exception is preserved as InnerException.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            'Return the filled data table
            Return dt
        End Using
    End Function


    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPRODUCT

        Using tmpTrace As New modPerformance.TraceObject
            Dim dt As clsDtPRODUCT
            Try
                'Instantiate a list of parameter names. This will contain a list of name value pairs
                Dim lstNameValuePairs As New List(Of String)
                'Create retrieval statement base
                Dim strSelectStatement As String = _
                    "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' Each parameter is checked for its '@' prefix, then turned into a LIKE or = test
                ' depending on the runtime type of its Value.
                For Each tmpSqlParameter In aspParams
                    'Create a name value pair 
                    'check for expected Name.
                    If Not tmpSqlParameter.ParameterName.StartsWith("@") Then
                        ' Raised inside the Try, so it reaches the caller wrapped by the general
                        ' catch.
                        Throw New System.ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & _
                            tmpSqlParameter.ParameterName)
                    End If
                    ' The test uses the runtime type of Value, not the parameter's SqlDbType. A
                    ' Value of Nothing or DBNull is not a String, so it falls to the = branch, and
                    ' so do numbers and dates.
                    If TypeOf tmpSqlParameter.Value Is String Then
                        ' "@fldProductCode" holding "A%" becomes "[fldProductCode] LIKE
                        ' @fldProductCode". The pattern is sent as a parameter, so '%' and '_' in
                        ' the value act as wildcards.
                        lstNameValuePairs.Add("[" & tmpSqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & tmpSqlParameter.ParameterName)
                    Else
                        ' Non-string values such as Integer, Boolean or Decimal get an exact
                        ' equality test.
                        lstNameValuePairs.Add( _
                            "[" & tmpSqlParameter.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & tmpSqlParameter.ParameterName)
                    End If
                Next
                'Add the WHERE clause to the statement
                If lstNameValuePairs.Count > 0 Then
                    'Append the where clause to the statement
                    strSelectStatement &= " WHERE " & Join(lstNameValuePairs.ToArray, " AND ")
                End If
                ' A connection is opened per call, and Using disposes it on every exit path.
                Using cnTDB As New SqlClient.SqlConnection(g_strConnectionString)
                    'Open connection
                    cnTDB.Open()
                    'Create command
                    Using cmTDB As New SqlClient.SqlCommand(strSelectStatement, cnTDB)
                        'Set a timeout preventing sql resources being tied up when something bad occurs.
                        cmTDB.CommandTimeout = 5
                        'Add parameters
                        cmTDB.Parameters.AddRange(aspParams)
                        'Fill the columns in the dataset
                        Using adapter As New SqlClient.SqlDataAdapter(cmTDB)
                            ' Assigned just before Fill, so the Return below is reached only with
                            ' a filled table.
                            dt = New clsDtPRODUCT
                            ' With no string parameters, this returns the same rows as
                            ' GetDataTable with the same arguments.
                            adapter.Fill(dt)
                        End Using
                    End Using
                    'Close sql connection
                    cnTDB.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' This catch must stay before the general catch, so that an abort is rethrown
                ' rather than wrapped.
                tmpTrace.Exception(ex)
                'This will be thrown when the application is shutting down.
                Throw
            Catch ex As Exception
                ' Records the failure, including validation errors thrown above, before wrapping.
                tmpTrace.Exception(ex)
                ' Wraps the failure and keeps the original as InnerException.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            'Return the filled data table
            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Combines the LIKE handling of GetDataTableLike with the ORDER BY suffix of GetDataTableSort.
    ''' strOrderBy is inserted into the SQL text unchanged, after the WHERE clause. An empty
    ''' strOrderBy produces invalid SQL, which surfaces as a wrapped exception.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPRODUCT

        Using tmpTrace As New modPerformance.TraceObject
            Dim dt As clsDtPRODUCT
            Try
                'Instantiate a list of parameter names. This will contain a list of name value pairs
                Dim lstNameValuePairs As New List(Of String)
                'Create retrieval statement base
                Dim strSelectStatement As String = _
                    "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' Each parameter gives a LIKE test when its Value is a String and an = test
                ' otherwise, and the tests are joined with AND.
                For Each tmpSqlParameter In aspParams
                    'Create a name value pair 
                    'check for expected Name.
                    If Not tmpSqlParameter.ParameterName.StartsWith("@") Then
                        ' Thrown inside the Try, so the caller receives it wrapped in a second
                        ' ApplicationException.
                        Throw New System.ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & _
                            tmpSqlParameter.ParameterName)
                    End If
                    ' Decided per parameter from the Value's runtime type. Parameters
                    ' "@fldProductDescription" = "%RUMP%" and "@fldProductActive" = True give
                    ' "[fldProductDescription] LIKE @fldProductDescription AND [fldProductActive]
                    ' = @fldProductActive".
                    If TypeOf tmpSqlParameter.Value Is String Then
                        ' Wildcards come only from the caller's value; none are added here.
                        lstNameValuePairs.Add("[" & tmpSqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & tmpSqlParameter.ParameterName)
                    Else
                        ' Nothing, DBNull and all non-string values use equality.
                        lstNameValuePairs.Add( _
                            "[" & tmpSqlParameter.ParameterName.Trim(New Char() {"@"c}) & _
                            "] = " & tmpSqlParameter.ParameterName)
                    End If
                Next
                'Add the WHERE clause to the statement
                If lstNameValuePairs.Count > 0 Then
                    'Append the where clause to the statement
                    strSelectStatement &= " WHERE " & Join(lstNameValuePairs.ToArray, " AND ")
                End If
                'Add the Order By Statement
                strSelectStatement &= " ORDER BY " & strOrderBy
                ' The same per-call connection pattern; disposal is guaranteed by Using.
                Using cnTDB As New SqlClient.SqlConnection(g_strConnectionString)
                    'Open connection
                    cnTDB.Open()
                    'Create command
                    Using cmTDB As New SqlClient.SqlCommand(strSelectStatement, cnTDB)
                        'Set a timeout preventing sql resources being tied up when something bad occurs.
                        cmTDB.CommandTimeout = 5
                        'Add parameters
                        cmTDB.Parameters.AddRange(aspParams)
                        'Fill the columns in the dataset
                        Using adapter As New SqlClient.SqlDataAdapter(cmTDB)
                            ' Assigned only when execution reaches Fill, which is why dt is
                            ' definitely set at the Return.
                            dt = New clsDtPRODUCT
                            ' Fill runs on the open connection and leaves it open until the Close
                            ' below.
                            adapter.Fill(dt)
                        End Using
                    End Using
                    'Close sql connection
                    cnTDB.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Traced and rethrown unchanged. The order of the catch blocks matters here.
                tmpTrace.Exception(ex)
                'This will be thrown when the application is shutting down.
                Throw
            Catch ex As Exception
                ' Every non-abort failure passes through here before being wrapped.
                tmpTrace.Exception(ex)
                ' The inner exception and its message are preserved in the wrapper.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            'Return the filled data table
            Return dt
        End Using
    End Function
    ''' <summary>
    ''' Returns the rows whose fldProductCode equals the given code, using a fixed WHERE clause
    ''' instead of building one. A String argument selects this overload over the SqlParameter
    ''' ParamArray one. A code that matches nothing returns an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal strfldProductCode As String) As clsDtPRODUCT
        ' Wraps the whole call in the trace object, which is also handed any exception below.
        Using tmpTrace As New modPerformance.TraceObject
            Dim tblDB As clsDtPRODUCT
            Try
                ' The filter is fixed to fldProductCode with exact equality; no LIKE is applied
                ' even though the value is a string.
                Dim strSelectStatement As String = _
                    "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"
                ' The connection is opened per call and disposed by Using on every path.
                Using cnTDB As New SqlClient.SqlConnection(g_strConnectionString)
                    'Open connection.
                    cnTDB.Open()
                    'Create command
                    Using cmTDB As New SqlClient.SqlCommand(strSelectStatement, cnTDB)
                        'Set a timeout preventing sql resources being tied up when something bad occurs.
                        cmTDB.CommandTimeout = 5
                        ' AddWithValue infers the parameter type from the String argument. If
                        ' strfldProductCode is Nothing, the parameter's Value is Nothing, which
                        ' ADO.NET does not send. The query then fails as missing a parameter and
                        ' the error is wrapped below.
                        cmTDB.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                        'Create an Sql Adapter.
                        Using adTBL As New SqlClient.SqlDataAdapter(cmTDB)
                            'Create the DataTable
                            tblDB = New clsDtPRODUCT
                            ' Fills a new table. Zero rows is a normal result and returns an empty
                            ' table.
                            adTBL.Fill(tblDB)
                        End Using
                    End Using
                    'Close connection.
                    cnTDB.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Rethrown as is, so aborts are not wrapped. This catch must precede the general
                ' catch.
                tmpTrace.Exception(ex)
                'This will be thrown when the application is shutting down.
                Throw
            Catch ex As Exception
                ' Records connection, timeout or SQL failures before they are wrapped.
                tmpTrace.Exception(ex)
                ' The original exception is kept as InnerException.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            'Return the field values.
            Return tblDB
        End Using
    End Function

    ''' <summary>
    ''' Returns rows with the given fldProductCode, ordered by strOrderBy. The String second
    ''' argument distinguishes this overload from GetDataTableSort(String, ParamArray SqlParameter).
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal strfldProductCode As String) As clsDtPRODUCT
        Using tmpTrace As New modPerformance.TraceObject
            Dim tblDB As clsDtPRODUCT
            Try
                ' strOrderBy is concatenated after the fixed WHERE clause, so it must be valid
                ' ordering SQL such as "[fldProductDescription]". An empty value leaves a bare
                ' ORDER BY, which the server rejects.
                Dim strSelectStatement As String = _
                    "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode ORDER BY " & strOrderBy
                ' The connection is created per call and released by Using even on failure.
                Using cnTDB As New SqlClient.SqlConnection(g_strConnectionString)
                    'Open connection.
                    cnTDB.Open()
                    'Create command
                    Using cmTDB As New SqlClient.SqlCommand(strSelectStatement, cnTDB)
                        'Set a timeout preventing sql resources being tied up when something bad occurs.
                        cmTDB.CommandTimeout = 5
                        ' The code is sent as a parameter, not as SQL text, so only strOrderBy is
                        ' written into the statement.
                        cmTDB.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                        'Create an Sql Adapter.
                        Using adTBL As New SqlClient.SqlDataAdapter(cmTDB)
                            'Create the DataTable
                            tblDB = New clsDtPRODUCT
                            ' Fill runs on the already-open connection, so the explicit Close
                            ' below is what releases it.
                            adTBL.Fill(tblDB)
                        End Using
                    End Using
                    'Close connection.
                    cnTDB.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Aborts are traced and rethrown unchanged, ahead of the general catch.
                tmpTrace.Exception(ex)
                'This will be thrown when the application is shutting down.
                Throw
            Catch ex As Exception
                ' Records any other failure before wrapping it.
                tmpTrace.Exception(ex)
                ' The wrapper keeps the original exception as InnerException and appends its
                ' message.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            'Return the field values.
            Return tblDB
        End Using
    End Function

End Class
