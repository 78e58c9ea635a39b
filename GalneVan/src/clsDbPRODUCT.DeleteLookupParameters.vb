' Reads, deletes and filters rows of the PRODUCT table, and builds typed SqlParameter objects for
' its columns. Each parameter factory names its parameter "@" plus the column name. The ParamArray
' Delete overloads and the two Lookup functions strip that "@" to recover the column, so a
' parameter from ParamfldX targets column fldX. Overloads without a connection open and close
' their own from g_strConnectionString. Overloads given a connection, and optionally a
' transaction, run on it as it is and leave it open. Each database method traces its work,
' rethrows ThreadAbortException as is and wraps every other error in an ApplicationException that
' names the method and the table.
Imports System.Data.SqlClient
Imports System.Globalization
Imports GalneVan.modPerformance


Partial Public NotInheritable Class clsDbPRODUCT

    #Region " Methods "

    ''' <summary>
    ''' Loads the rows whose fldProductCode equals the given code into the table "PRODUCT" of the
    ''' dataset, creating that table if it is absent. It uses the caller's connection and
    ''' transaction, so it sees changes not yet committed in that transaction. The adapter appends
    ''' rows to any already in the table, or refreshes matching rows when the table has a primary
    ''' key.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String)
        Using tpTrace As New TraceObject()
            Try

                ' The explicit column list fixes the shape of the filled table; a column added to
                ' PRODUCT does not appear in the dataset until it is listed here.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Five seconds; a query that runs longer raises a SqlException, which the
                    ' general handler below wraps.
                    cmdCommand.CommandTimeout = 5

                    ' AddWithValue infers NVarChar from a String. The code travels as a parameter
                    ' value and is never spliced into the SQL text.
                    cmdCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        daAdapter.Fill(dsDataSet, "PRODUCT")
                    End Using

                End Using

            Catch excError As System.Threading.ThreadAbortException
                ' A ThreadAbortException is traced and rethrown with a bare Throw, so it keeps its
                ' type and stack instead of being wrapped. The runtime would re-raise it at the
                ' end of the catch block in any case.
                tpTrace.Exception(excError)
                Throw

            Catch excError As Exception
                tpTrace.Exception(excError)
                ' The original exception is kept as InnerException. Its message is appended after
                ' the method and table prefix, so the caller sees both where and why it failed.
                Throw New ApplicationException("clsDbPRODUCT.Fill: Error retrieving data from table ""PRODUCT"": " & excError.Message, excError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes every row with the given code on a connection it opens for this call alone. The row
    ''' count is not checked, so a code with no row succeeds silently.
    ''' </summary>
    Friend Shared Sub Delete(ByVal strfldProductCode As String)
        Using tpTrace As New TraceObject()
            Try

                Dim strSQL As String = "DELETE FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"
                ' The Using block disposes the connection on the failure path as well; the
                ' explicit Close below runs only on success.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 5

                        cmdCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                        cmdCommand.ExecuteNonQuery()

                    End Using

                    scConnection.Close()
                End Using

            Catch excError As System.Threading.ThreadAbortException
                tpTrace.Exception(excError)
                Throw

            Catch excError As Exception
                tpTrace.Exception(excError)
                Throw New ApplicationException("clsDbPRODUCT.Delete: Error deleting data from table ""PRODUCT"": " & excError.Message, excError)

            End Try
        End Using
    End Sub

    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        Using tpTrace As New TraceObject()
            Try

                Dim lstCriteria As New List(Of String)
                Dim strSQL As String = "DELETE FROM [PRODUCT]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    For Each spParam As SqlParameter In aspParams
                        ' A name without "@" throws before any SQL runs; the connection has
                        ' already opened at this point and is disposed by the Using block.
                        If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        ' The column name is copied from the parameter name into the SQL text, so
                        ' the name must match a real PRODUCT column or the statement fails on the
                        ' server. Trim strips "@" from both ends of the name.
                        lstCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    Next
                    ' With no parameters the WHERE clause is never added and the statement deletes
                    ' every row in PRODUCT. A DBNull value compared with "=" matches no rows under
                    ' SQL Server's default ANSI_NULLS setting.
                    If lstCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstCriteria.ToArray, " AND ")

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 5

                        ' AddRange attaches the caller's own SqlParameter objects. A SqlParameter
                        ' can belong to only one parameter collection, so the same instances
                        ' cannot be passed to another command afterwards.
                        cmdCommand.Parameters.AddRange(aspParams)

                        cmdCommand.ExecuteNonQuery()

                    End Using

                    scConnection.Close()
                End Using

            Catch excError As System.Threading.ThreadAbortException
                tpTrace.Exception(excError)
                Throw

            Catch excError As Exception
                tpTrace.Exception(excError)
                Throw New ApplicationException("clsDbPRODUCT.Delete: Error deleting data from table ""PRODUCT"": " & excError.Message, excError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by code on the caller's connection, which must already be open and is not closed
    ''' here. No transaction is set on the command, so SqlClient refuses to run it while the
    ''' connection has a pending local transaction; use the overload that takes one.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal strfldProductCode As String)
        Using tpTrace As New TraceObject()
            Try

                Dim strSQL As String = "DELETE FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5

                    cmdCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    cmdCommand.ExecuteNonQuery()

                End Using

            Catch excError As System.Threading.ThreadAbortException
                tpTrace.Exception(excError)
                Throw

            Catch excError As Exception
                tpTrace.Exception(excError)
                Throw New ApplicationException("clsDbPRODUCT.Delete: Error deleting data from table ""PRODUCT"": " & excError.Message, excError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds the same AND criteria from parameter names as the self-connecting overload, but runs
    ''' on the caller's open connection without a transaction. An empty parameter list again deletes
    ''' the whole table.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tpTrace As New TraceObject()
            Try

                Dim lstCriteria As New List(Of String)
                Dim strSQL As String = "DELETE FROM [PRODUCT]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next
                If lstCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstCriteria.ToArray, " AND ")

                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5

                    cmdCommand.Parameters.AddRange(aspParams)

                    cmdCommand.ExecuteNonQuery()

                End Using

            Catch excError As System.Threading.ThreadAbortException
                tpTrace.Exception(excError)
                Throw

            Catch excError As Exception
                tpTrace.Exception(excError)
                Throw New ApplicationException("clsDbPRODUCT.Delete: Error deleting data from table ""PRODUCT"": " & excError.Message, excError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by code inside the caller's transaction. The removal becomes permanent only if the
    ''' caller commits, and a rollback restores the rows.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String)
        Using tpTrace As New TraceObject()
            Try

                Dim strSQL As String = "DELETE FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 5

                    cmdCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    cmdCommand.ExecuteNonQuery()

                End Using

            Catch excError As System.Threading.ThreadAbortException
                tpTrace.Exception(excError)
                Throw

            Catch excError As Exception
                tpTrace.Exception(excError)
                Throw New ApplicationException("clsDbPRODUCT.Delete: Error deleting data from table ""PRODUCT"": " & excError.Message, excError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by the parameter criteria inside the caller's transaction. Commit and rollback stay
    ''' with the caller, and an empty parameter list still removes every row once committed.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using tpTrace As New TraceObject()
            Try

                Dim lstCriteria As New List(Of String)
                Dim strSQL As String = "DELETE FROM [PRODUCT]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next
                If lstCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstCriteria.ToArray, " AND ")

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 5

                    cmdCommand.Parameters.AddRange(aspParams)

                    cmdCommand.ExecuteNonQuery()

                End Using

            Catch excError As System.Threading.ThreadAbortException
                tpTrace.Exception(excError)
                Throw

            Catch excError As Exception
                tpTrace.Exception(excError)
                Throw New ApplicationException("clsDbPRODUCT.Delete: Error deleting data from table ""PRODUCT"": " & excError.Message, excError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Filters an in-memory typed table with a DataTable.Select expression built from the parameter
    ''' values; nothing is sent to the database. It returns the first row Select yields, or Nothing
    ''' when no row matches. For example, ParamfldProductCode("O'Neil") becomes the filter
    ''' "fldProductCode = 'O''Neil'".
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbPRODUCT.clsDtPRODUCT, ByVal ParamArray aspParams() As SqlParameter) As clsDrPRODUCT
        Using tpTrace As New TraceObject()
            Dim lstCriteria As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String is tested before IsNumeric, so a numeric-looking text value is still
                    ' quoted. A single quote is doubled as the Select expression syntax requires.
                    If TypeOf spParam.Value Is String Then
                        lstCriteria.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' Concatenation turns the Boolean into True or False, which the expression
                        ' syntax accepts as literals.
                        lstCriteria.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        ' Dates go between # signs in invariant month-first form with seven
                        ' fractional digits, so the filter does not depend on the current culture.
                        lstCriteria.Add(String.Format(DateTimeFormatInfo.InvariantInfo, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' The invariant culture keeps "." as the decimal separator; a price of
                        ' 12.5 yields "fldProductPrice = 12.5" on any locale.
                        lstCriteria.Add(String.Format(NumberFormatInfo.InvariantInfo, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lstCriteria.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        ' A DBNull value, which the nullable factories produce for missing values,
                        ' falls through every test and throws here. A Nothing value fails on
                        ' GetType instead; both reach the caller as the wrapped
                        ' ApplicationException.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' With no parameters the joined filter is empty and Select returns every row, so
                ' the first row of the table comes back.
                Dim adrResults As clsDrPRODUCT() = CType(dtTable.Select(String.Join(" AND ", lstCriteria.ToArray)), clsDrPRODUCT())
                If adrResults Is Nothing OrElse adrResults.Length = 0 Then Return Nothing
                Return adrResults(0)

            Catch excError As System.Threading.ThreadAbortException
                ' Rethrown as is and, unlike the database methods, without tracing.
                Throw

            Catch excError As Exception
                tpTrace.Exception(excError)
                Throw New ApplicationException("clsDbPRODUCT.LookupDataRowFromTable: Error filtering data in table ""PRODUCT"": " & excError.Message, excError)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same filter as LookupDataRowFromTable but copies every match into a new table.
    ''' Edits to the result do not touch dtTable, and no match gives an empty table rather than
    ''' Nothing.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDbPRODUCT.clsDtPRODUCT, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCT
        Using tpTrace As New TraceObject()
            Dim lstCriteria As New List(Of String)
            Try
                Dim adtResults As New clsDtPRODUCT
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstCriteria.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lstCriteria.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        lstCriteria.Add(String.Format(DateTimeFormatInfo.InvariantInfo, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstCriteria.Add(String.Format(NumberFormatInfo.InvariantInfo, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lstCriteria.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                Dim adrResults As clsDrPRODUCT() = CType(dtTable.Select(String.Join(" AND ", lstCriteria.ToArray)), clsDrPRODUCT())
                If Not adrResults Is Nothing Then
                    For Each drResult As clsDrPRODUCT In adrResults
                        ' ImportRow copies both current and original values and keeps the RowState
                        ' of the source row.
                        adtResults.ImportRow(drResult)
                    Next
                End If
                Return adtResults

            Catch excError As System.Threading.ThreadAbortException
                Throw

            Catch excError As Exception
                tpTrace.Exception(excError)
                Throw New ApplicationException("clsDbPRODUCT.LookupDataTableFromTable: Error filtering data in table ""PRODUCT"": " & excError.Message, excError)

            End Try
        End Using
    End Function

    Friend Shared Function ParamfldProductCode( _
            ByVal strfldProductCode As String) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldProductCode", _
            .SqlDbType = SqlDbType.VarChar, _
            .Value = strfldProductCode _
        }
    End Function

    ''' <summary>
    ''' Wraps the text in "%" wildcards and escapes each literal "%" as "[%]", so "10%" becomes
    ''' "%10[%]%". The pattern matches as a pattern only where the SQL compares with LIKE; the
    ''' Delete and Lookup methods here compare with "=". A Nothing argument throws at Replace.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCode( _
            ByVal strfldProductCode As String) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldProductCode", _
            .SqlDbType = SqlDbType.VarChar, _
            .Value = "%" & strfldProductCode.Replace("%", "[%]") & "%" _
        }
    End Function

    ''' <summary>
    ''' The argument cannot be Nothing, so this parameter always carries a BigInt value and never
    ''' DBNull.
    ''' </summary>
    Friend Shared Function ParamfldProductEANBarcode( _
            ByVal lngfldProductEANBarcode As Int64) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldProductEANBarcode", _
            .SqlDbType = SqlDbType.BigInt, _
            .Value = lngfldProductEANBarcode _
        }
    End Function

    ''' <summary>
    ''' Typed as VarChar, so the text is not sent with the NVarChar type that AddWithValue would
    ''' infer.
    ''' </summary>
    Friend Shared Function ParamfldProductGeneralStatement( _
            ByVal strfldProductGeneralStatement As String) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldProductGeneralStatement", _
            .SqlDbType = SqlDbType.VarChar, _
            .Value = strfldProductGeneralStatement _
        }
    End Function

    ''' <summary>
    ''' Same wildcard wrapping and "%" escaping as LikeParamfldProductCode, under the plain
    ''' parameter's name.
    ''' </summary>
    Friend Shared Function LikeParamfldProductGeneralStatement( _
            ByVal strfldProductGeneralStatement As String) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldProductGeneralStatement", _
            .SqlDbType = SqlDbType.VarChar, _
            .Value = "%" & strfldProductGeneralStatement.Replace("%", "[%]") & "%" _
        }
    End Function

    ''' <summary>
    ''' Like the other non-nullable text factories, it passes Nothing through as an unset Value
    ''' rather than DBNull.
    ''' </summary>
    Friend Shared Function ParamfldProductDescription( _
            ByVal strfldProductDescription As String) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldProductDescription", _
            .SqlDbType = SqlDbType.VarChar, _
            .Value = strfldProductDescription _
        }
    End Function

    ''' <summary>
    ''' Wraps the description in wildcards for a contains-style LIKE search; a Nothing argument
    ''' throws at Replace.
    ''' </summary>
    Friend Shared Function LikeParamfldProductDescription( _
            ByVal strfldProductDescription As String) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldProductDescription", _
            .SqlDbType = SqlDbType.VarChar, _
            .Value = "%" & strfldProductDescription.Replace("%", "[%]") & "%" _
        }
    End Function

    ''' <summary>
    ''' A Nullable without a value becomes DBNull.Value, so the column is written as NULL, or
    ''' matches no rows when compared with "=". Money keeps four decimal places.
    ''' </summary>
    Friend Shared Function ParamfldProductFixWeight( _
            ByVal decfldProductFixWeight As Nullable(Of Decimal)) _
        As SqlParameter

        Dim prmParameter As New SqlParameter()
        prmParameter.ParameterName = "@fldProductFixWeight"
        prmParameter.SqlDbType = SqlDbType.Money

        If Not decfldProductFixWeight.HasValue Then
            prmParameter.Value = DBNull.Value
        Else
            prmParameter.Value = decfldProductFixWeight
        End If

        Return prmParameter
    End Function

    ''' <summary>
    ''' Same Nullable-to-DBNull mapping as ParamfldProductFixWeight, sent as Money.
    ''' </summary>
    Friend Shared Function ParamfldProductMinWeight( _
            ByVal decfldProductMinWeight As Nullable(Of Decimal)) _
        As SqlParameter

        Dim prmParameter As New SqlParameter()
        prmParameter.ParameterName = "@fldProductMinWeight"
        prmParameter.SqlDbType = SqlDbType.Money

        If Not decfldProductMinWeight.HasValue Then
            prmParameter.Value = DBNull.Value
        Else
            prmParameter.Value = decfldProductMinWeight
        End If

        Return prmParameter
    End Function

    ''' <summary>
    ''' Same Nullable-to-DBNull mapping, sent as Money.
    ''' </summary>
    Friend Shared Function ParamfldProductMaxWeight( _
            ByVal decfldProductMaxWeight As Nullable(Of Decimal)) _
        As SqlParameter

        Dim prmParameter As New SqlParameter()
        prmParameter.ParameterName = "@fldProductMaxWeight"
        prmParameter.SqlDbType = SqlDbType.Money

        If Not decfldProductMaxWeight.HasValue Then
            prmParameter.Value = DBNull.Value
        Else
            prmParameter.Value = decfldProductMaxWeight
        End If

        Return prmParameter
    End Function

    ''' <summary>
    ''' SmallInt matches the Int16 range; a missing value becomes DBNull.
    ''' </summary>
    Friend Shared Function ParamfldProductMSAGrade( _
            ByVal shtfldProductMSAGrade As Nullable(Of Int16)) _
        As SqlParameter

        Dim prmParameter As New SqlParameter()
        prmParameter.ParameterName = "@fldProductMSAGrade"
        prmParameter.SqlDbType = SqlDbType.SmallInt

        If Not shtfldProductMSAGrade.HasValue Then
            prmParameter.Value = DBNull.Value
        Else
            prmParameter.Value = shtfldProductMSAGrade
        End If

        Return prmParameter
    End Function

    ''' <summary>
    ''' This text factory checks for Nothing and sends DBNull, so the column can be set to NULL.
    ''' </summary>
    Friend Shared Function ParamfldProductHungStyle( _
            ByVal strfldProductHungStyle As String) _
        As SqlParameter

        Dim prmParameter As New SqlParameter()
        prmParameter.ParameterName = "@fldProductHungStyle"
        prmParameter.SqlDbType = SqlDbType.VarChar

        If strfldProductHungStyle Is Nothing Then
            prmParameter.Value = DBNull.Value
        Else
            prmParameter.Value = strfldProductHungStyle
        End If

        Return prmParameter
    End Function

    ''' <summary>
    ''' Although the plain factory accepts Nothing, this one throws at Replace when given Nothing.
    ''' </summary>
    Friend Shared Function LikeParamfldProductHungStyle( _
            ByVal strfldProductHungStyle As String) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldProductHungStyle", _
            .SqlDbType = SqlDbType.VarChar, _
            .Value = "%" & strfldProductHungStyle.Replace("%", "[%]") & "%" _
        }
    End Function

    ''' <summary>
    ''' The grade ID factories take a non-nullable Int64, so none of them can express NULL.
    ''' </summary>
    Friend Shared Function ParamfldMSAGrillGradeID( _
            ByVal lngfldMSAGrillGradeID As Int64) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldMSAGrillGradeID", _
            .SqlDbType = SqlDbType.BigInt, _
            .Value = lngfldMSAGrillGradeID _
        }
    End Function

    Friend Shared Function ParamfldMSACornGradeID( _
            ByVal lngfldMSACornGradeID As Int64) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldMSACornGradeID", _
            .SqlDbType = SqlDbType.BigInt, _
            .Value = lngfldMSACornGradeID _
        }
    End Function

    Friend Shared Function ParamfldMSARoastGradeID( _
            ByVal lngfldMSARoastGradeID As Int64) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldMSARoastGradeID", _
            .SqlDbType = SqlDbType.BigInt, _
            .Value = lngfldMSARoastGradeID _
        }
    End Function

    Friend Shared Function ParamfldMSAStirFryGradeID( _
            ByVal lngfldMSAStirFryGradeID As Int64) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldMSAStirFryGradeID", _
            .SqlDbType = SqlDbType.BigInt, _
            .Value = lngfldMSAStirFryGradeID _
        }
    End Function

    Friend Shared Function ParamfldMSASlowCookGradeID( _
            ByVal lngfldMSASlowCookGradeID As Int64) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldMSASlowCookGradeID", _
            .SqlDbType = SqlDbType.BigInt, _
            .Value = lngfldMSASlowCookGradeID _
        }
    End Function

    Friend Shared Function ParamfldMSAThinSliceGradeID( _
            ByVal lngfldMSAThinSliceGradeID As Int64) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldMSAThinSliceGradeID", _
            .SqlDbType = SqlDbType.BigInt, _
            .Value = lngfldMSAThinSliceGradeID _
        }
    End Function

    ''' <summary>
    ''' An unset Nullable Boolean becomes DBNull; a set value goes as Bit.
    ''' </summary>
    Friend Shared Function ParamfldProductActive( _
            ByVal blnfldProductActive As Nullable(Of Boolean)) _
        As SqlParameter

        Dim prmParameter As New SqlParameter()
        prmParameter.ParameterName = "@fldProductActive"
        prmParameter.SqlDbType = SqlDbType.Bit

        If Not blnfldProductActive.HasValue Then
            prmParameter.Value = DBNull.Value
        Else
            prmParameter.Value = blnfldProductActive
        End If

        Return prmParameter
    End Function

    ''' <summary>
    ''' A plain Boolean, so this flag can only be sent as True or False.
    ''' </summary>
    Friend Shared Function ParamfldProductEnterPieces( _
            ByVal blnfldProductEnterPieces As Boolean) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldProductEnterPieces", _
            .SqlDbType = SqlDbType.Bit, _
            .Value = blnfldProductEnterPieces _
        }
    End Function

    ''' <summary>
    ''' Same Nullable-to-DBNull mapping as the weight factories, sent as Money with four decimal
    ''' places.
    ''' </summary>
    Friend Shared Function ParamfldProductPrice( _
            ByVal decfldProductPrice As Nullable(Of Decimal)) _
        As SqlParameter

        Dim prmParameter As New SqlParameter()
        prmParameter.ParameterName = "@fldProductPrice"
        prmParameter.SqlDbType = SqlDbType.Money

        If Not decfldProductPrice.HasValue Then
            prmParameter.Value = DBNull.Value
        Else
            prmParameter.Value = decfldProductPrice
        End If

        Return prmParameter
    End Function

    ''' <summary>
    ''' A plain Boolean sent as Bit; it cannot express NULL.
    ''' </summary>
    Friend Shared Function ParamfldProductUseExpiry( _
            ByVal blnfldProductUseExpiry As Boolean) _
        As SqlParameter

        Return New SqlParameter With _
        {   _
            .ParameterName = "@fldProductUseExpiry", _
            .SqlDbType = SqlDbType.Bit, _
            .Value = blnfldProductUseExpiry _
        }
    End Function

    ''' <summary>
    ''' A missing tare weight becomes DBNull; a set value goes as Money.
    ''' </summary>
    Friend Shared Function ParamfldProductTareWeight( _
            ByVal decfldProductTareWeight As Nullable(Of Decimal)) _
        As SqlParameter

        Dim prmParameter As New SqlParameter()
        prmParameter.ParameterName = "@fldProductTareWeight"
        prmParameter.SqlDbType = SqlDbType.Money

        If Not decfldProductTareWeight.HasValue Then
            prmParameter.Value = DBNull.Value
        Else
            prmParameter.Value = decfldProductTareWeight
        End If

        Return prmParameter
    End Function

    ''' <summary>
    ''' Int matches the Int32 range; an unset value becomes DBNull.
    ''' </summary>
    Friend Shared Function ParamfldProductTypeID( _
            ByVal intfldProductTypeID As Nullable(Of Int32)) _
        As SqlParameter

        Dim prmParameter As New SqlParameter()
        prmParameter.ParameterName = "@fldProductTypeID"
        prmParameter.SqlDbType = SqlDbType.Int

        If Not intfldProductTypeID.HasValue Then
            prmParameter.Value = DBNull.Value
        Else
            prmParameter.Value = intfldProductTypeID
        End If

        Return prmParameter
    End Function

    #End Region

End Class
