' Reads, deletes and filters rows of the ProductSuppliers table, and builds the SqlParameter
' objects those calls take. The Param and LikeParam factories name each parameter after a column.
' The Fill, Delete and Lookup methods strip the '@' from that name and use what is left as the
' column name in a WHERE clause or a DataTable.Select filter. Fill methods load matches into a
' DataSet table named ProductSuppliers on a caller-supplied connection and transaction, while the
' Delete overloads either open their own connection from g_strConnectionString or run on the
' caller's. Lookup methods filter rows already in memory and do not query the database.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProductSuppliers

#Region "Fill"

        Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
                ' The trace object is disposed when the method ends, after any exception has been
                ' passed to it.
                Using objPerf As New TraceObject()
                    Try
                        Dim strSQL As String
                        Dim aspParam As SqlParameter
                        Dim lstParams As New List(Of String)

                        ' Build SQL string (don't filter deleted records)
                        strSQL = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"

                        For Each aspParam In aspParams
                            ' Parameter names double as column names, so the '@' prefix is
                            ' required here and is stripped when the clause is built.
                            If Not aspParam.ParameterName.StartsWith("@") Then
                                Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                            End If
                            ' The test is on the runtime value, not on SqlDbType, so
                            ' ParamfldProductCode called with Nothing (value DBNull) falls through
                            ' to the equality branch.
                            If TypeOf aspParam.Value Is String Then
                                ' Strings will be searched using wildcard
                                lstParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                            Else
                                ' Otherwise use standard comparison
                                lstParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                            End If
                        Next
                        ' Example: @fldProductCode and @ProductSuppliersIsActive give WHERE
                        ' [fldProductCode] LIKE @fldProductCode AND [ProductSuppliersIsActive] =
                        ' @ProductSuppliersIsActive.
                        If lstParams.Count > 0 Then
                            strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                        End If

                        ' Prepare command
                        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                            ' The timeout is in seconds.
                            cmdCommand.CommandTimeout = 60
                            ' The same parameter objects supply both the names written into the
                            ' SQL text and the values, so build new ones for each call with the
                            ' factory functions below rather than reusing ones already attached to
                            ' an earlier command.
                            cmdCommand.Parameters.AddRange(aspParams)

                            ' Fill dataset
                            Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                                ' Fill creates the ProductSuppliers table in the dataset if it is
                                ' missing and otherwise adds rows to it. The adapter opens and
                                ' closes a closed connection itself, but a non-Nothing transaction
                                ' needs the open connection it was started on.
                                daDataAdapter.Fill(dsDataSet, "ProductSuppliers")
                            End Using
                        End Using
                    Catch exThread As Threading.ThreadAbortException
                        ' Thread aborts are recorded and then rethrown unchanged rather than
                        ' wrapped.
                        objPerf.Exception(exThread)
                        Throw
                    Catch ex As Exception
                        ' Any other failure, including the parameter-name exception thrown above,
                        ' is recorded and wrapped with the table name, keeping the original as the
                        ' inner exception.
                        objPerf.Exception(ex)
                        Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
                    End Try
                End Using
        End Sub
        ''' <summary>
        ''' Filters exactly as FillLike does, then appends an optional ORDER BY after checking
        ''' strOrderBy against g_strOrderByListPattern. Nothing skips both the check and the sort.
        ''' Any other value is checked even when blank, and is added to the query only when it has
        ''' non-space characters.
        ''' </summary>
        Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
                Using objPerf As New TraceObject()
                    Try
                        Dim strSQL As String
                        Dim aspParam As SqlParameter
                        Dim lstParams As New List(Of String)

                        ' Build SQL string (don't filter deleted records)
                        strSQL = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers]"

                        ' Same '@' rule and LIKE-versus-equality choice as in FillLike.
                        For Each aspParam In aspParams
                            If Not aspParam.ParameterName.StartsWith("@") Then
                                Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                            End If
                            If TypeOf aspParam.Value Is String Then
                                ' Strings will be searched using wildcard
                                lstParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                            Else
                                ' Otherwise use standard comparison
                                lstParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                            End If
                        Next
                        If lstParams.Count > 0 Then
                            strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                        End If

                        ' Only column names, brackets, commas and sort directions are allowed
                        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                            ' This is thrown before any command is built, so nothing reaches the
                            ' server; the general catch below then wraps it.
                            Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                        End If

                        ' A blank string that passed the pattern adds no clause, so SQL Server
                        ' returns rows in no guaranteed order.
                        If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then
                            strSQL &= " ORDER BY " & strOrderBy
                        End If

                        ' Prepare command
                        Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                            cmdCommand.CommandTimeout = 60
                            ' The parameters here are attached to the command in the same way as
                            ' in FillLike, so the same rule about fresh objects applies.
                            cmdCommand.Parameters.AddRange(aspParams)

                            ' Fill dataset
                            Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                                ' Rows are appended to the same ProductSuppliers table that the
                                ' other Fill methods use.
                                daDataAdapter.Fill(dsDataSet, "ProductSuppliers")
                            End Using
                        End Using
                    Catch exThread As Threading.ThreadAbortException
                        objPerf.Exception(exThread)
                        Throw
                    Catch ex As Exception
                        objPerf.Exception(ex)
                        Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
                    End Try
                End Using
        End Sub
    ''' <summary>
    ''' Loads the single row whose key equals guidProductSuppliersID, if it exists, into the
    ''' dataset's ProductSuppliers table. An unmatched key adds nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductSuppliersID As System.Guid)
            Using objPerf As New TraceObject()
                Try

                    ' Build SQL string (don't filter deleted records)
                    Dim strSQL As String = "SELECT [ProductSuppliersID], [fldProductCode], [fldSupplierCode], [ProductSuppliersOrder], [ProductSuppliersCode], [ProductSuppliersIsActive] FROM [ProductSuppliers] WHERE [ProductSuppliersID] = @ProductSuppliersID"

                    ' Prepare command
                    Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                        cmdCommand.CommandTimeout = 60

                        ' Fill table
                        cmdCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                        ' The parameter added above takes its uniqueidentifier type from the Guid
                        ' argument through AddWithValue.
                        Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                            daDataAdapter.Fill(dsDataSet, "ProductSuppliers")
                        End Using
                    End Using
                Catch exThread As Threading.ThreadAbortException
                    objPerf.Exception(exThread)
                    Throw
                Catch ex As Exception
                    objPerf.Exception(ex)
                    Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
                End Try
            End Using
        End Sub

#End Region

#Region "Delete"

    ''' <summary>
    ''' Removes the row with this key on a connection it opens itself from g_strConnectionString, so
    ''' the delete commits on its own, outside any transaction the caller holds. An unknown key
    ''' deletes nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidProductSuppliersID As System.Guid)
            Using objPerf As New TraceObject()
                Try

                    ' Build SQL string (don't filter deleted records)
                    Dim strSQL As String = "DELETE FROM [ProductSuppliers] WHERE [ProductSuppliersID] = @ProductSuppliersID"

                    Using scConnection As New SqlConnection(g_strConnectionString)
                        ' The connection is opened explicitly because ExecuteNonQuery, unlike the
                        ' adapter's Fill, requires an open connection.
                        scConnection.Open()

                        ' Prepare command
                        Using cmdCommand As New SqlCommand(strSQL, scConnection)
                            cmdCommand.CommandTimeout = 60

                            ' Delete table record from database
                            cmdCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                            cmdCommand.ExecuteNonQuery()
                        End Using

                        ' The Using block also closes the connection on the exception path.
                        scConnection.Close()
                    End Using
                Catch exThread As Threading.ThreadAbortException
                    objPerf.Exception(exThread)
                    Throw
                Catch ex As Exception
                    objPerf.Exception(ex)
                    Throw New ApplicationException("clsDbProductSuppliers.Delete: Error deleting data from table ""ProductSuppliers"": " & ex.Message, ex)
                End Try
            End Using
        End Sub
    ''' <summary>
    ''' Deletes every row whose columns equal all the given parameter values, on a connection it
    ''' opens itself. Unlike FillLike, strings are compared with =, so a LikeParam value is matched
    ''' literally, % signs included. With no parameters the statement has no WHERE clause and
    ''' removes every row in the table.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
            Using objPerf As New TraceObject()
                Try
                    Dim strSQL As String
                    Dim aspParam As SqlParameter
                    Dim lstParams As New List(Of String)

                    ' Build SQL string (don't filter deleted records)
                    strSQL = "DELETE FROM [ProductSuppliers]"

                    Using scConnection As New SqlConnection(g_strConnectionString)
                        scConnection.Open()

                        ' Same '@' rule as the Fill methods; a name without the prefix stops the
                        ' call before any SQL runs.
                        For Each aspParam In aspParams
                            If Not aspParam.ParameterName.StartsWith("@") Then
                                Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                            End If
                            lstParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)

                        Next
                        If lstParams.Count > 0 Then
                            ' Example: @fldSupplierCode alone gives DELETE FROM [ProductSuppliers]
                            ' WHERE [fldSupplierCode] = @fldSupplierCode.
                            strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                        End If

                        ' Prepare command
                        Using cmdCommand As New SqlCommand(strSQL, scConnection)
                            cmdCommand.CommandTimeout = 60
                            ' The parameter objects become owned by this command, so build new
                            ' ones for each delete.
                            cmdCommand.Parameters.AddRange(aspParams)


                            ' Delete table record from database
                            cmdCommand.ExecuteNonQuery()
                        End Using

                        scConnection.Close()
                    End Using
                Catch exThread As Threading.ThreadAbortException
                    objPerf.Exception(exThread)
                    Throw
                Catch ex As Exception
                    objPerf.Exception(ex)
                    Throw New ApplicationException("clsDbProductSuppliers.Delete: Error deleting data from table ""ProductSuppliers"": " & ex.Message, ex)
                End Try
            End Using
        End Sub

    ''' <summary>
    ''' Deletes by key on the caller's connection, which must already be open. No transaction is
    ''' attached, so SqlClient rejects the command if the connection has a pending local
    ''' transaction.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As System.Guid)
            Using objPerf As New TraceObject()
                Try

                    ' Build SQL string (don't filter deleted records)
                    Dim strSQL As String = "DELETE FROM [ProductSuppliers] WHERE [ProductSuppliersID] = @ProductSuppliersID"

                    ' Prepare command
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60

                        ' Delete table record from database
                        cmdCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                        cmdCommand.ExecuteNonQuery()
                    End Using
                Catch exThread As Threading.ThreadAbortException
                    objPerf.Exception(exThread)
                    Throw
                Catch ex As Exception
                    objPerf.Exception(ex)
                    Throw New ApplicationException("clsDbProductSuppliers.Delete: Error deleting data from table ""ProductSuppliers"": " & ex.Message, ex)
                End Try
            End Using
        End Sub
    ''' <summary>
    ''' Parameter-based delete on the caller's open connection without a transaction. It builds the
    ''' same equality-only WHERE clause as the other parameter deletes, and deletes the whole table
    ''' when no parameters are passed.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
            Using objPerf As New TraceObject()
                Try
                    Dim strSQL As String
                    Dim aspParam As SqlParameter
                    Dim lstParams As New List(Of String)

                    ' Build SQL string (don't filter deleted records)
                    strSQL = "DELETE FROM [ProductSuppliers]"

                    For Each aspParam In aspParams
                        If Not aspParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        End If
                        lstParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)

                    Next
                    If lstParams.Count > 0 Then
                        strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                    End If


                    ' Prepare command
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)

                        ' Delete table record from database
                        cmdCommand.ExecuteNonQuery()
                    End Using
                Catch exThread As Threading.ThreadAbortException
                    objPerf.Exception(exThread)
                    Throw
                Catch ex As Exception
                    objPerf.Exception(ex)
                    Throw New ApplicationException("clsDbProductSuppliers.Delete: Error deleting data from table ""ProductSuppliers"": " & ex.Message, ex)
                End Try
            End Using
        End Sub

    ''' <summary>
    ''' Deletes by key inside stTransaction, which must belong to scConnection; the row is gone for
    ''' good only once the caller commits.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductSuppliersID As System.Guid)
            Using objPerf As New TraceObject()
                Try

                    ' Build SQL string (don't filter deleted records)
                    Dim strSQL As String = "DELETE FROM [ProductSuppliers] WHERE [ProductSuppliersID] = @ProductSuppliersID"

                    ' Prepare command
                    Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                        cmdCommand.CommandTimeout = 60

                        ' Delete table record from database
                        cmdCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)
                        cmdCommand.ExecuteNonQuery()
                    End Using
                Catch exThread As Threading.ThreadAbortException
                    objPerf.Exception(exThread)
                    Throw
                Catch ex As Exception
                    objPerf.Exception(ex)
                    Throw New ApplicationException("clsDbProductSuppliers.Delete: Error deleting data from table ""ProductSuppliers"": " & ex.Message, ex)
                End Try
            End Using
        End Sub
    ''' <summary>
    ''' Parameter-based delete inside the caller's transaction. With no parameters it still removes
    ''' every row, though a rollback by the caller undoes it.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
            Using objPerf As New TraceObject()
                Try
                    Dim strSQL As String
                    Dim aspParam As SqlParameter
                    Dim lstParams As New List(Of String)

                    ' Build SQL string (don't filter deleted records)
                    strSQL = "DELETE FROM [ProductSuppliers]"

                    For Each aspParam In aspParams
                        If Not aspParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        End If
                        lstParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)

                    Next
                    If lstParams.Count > 0 Then
                        strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                    End If


                    ' Prepare command
                    Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)

                        ' Delete table record from database
                        cmdCommand.ExecuteNonQuery()
                    End Using
                Catch exThread As Threading.ThreadAbortException
                    objPerf.Exception(exThread)
                    Throw
                Catch ex As Exception
                    objPerf.Exception(ex)
                    Throw New ApplicationException("clsDbProductSuppliers.Delete: Error deleting data from table ""ProductSuppliers"": " & ex.Message, ex)
                End Try
            End Using
        End Sub

#End Region

#Region "LookupDataRowFromTable"

    ''' <summary>
    ''' Searches rows already loaded in dtTable, not the database, by turning each parameter into a
    ''' DataTable.Select filter term, and returns the first match or Nothing. Terms are joined with
    ''' AND. With no parameters the filter is empty, Select returns every row, and the first row of
    ''' the table comes back.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtProductSuppliers, ByVal ParamArray aspParams() As SqlParameter) As clsDrProductSuppliers
            Using objPerf As New TraceObject()
                Dim lstParams As New List(Of String)
                Dim aspParam As SqlParameter
                Dim adrResults() As clsDrProductSuppliers

                Try
                    ' Build parameter list
                    For Each aspParam In aspParams
                        ' Only the first character is removed here, through Substring(1), and the
                        ' name is used without brackets in the filter expression.
                        If Not aspParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        End If
                        ' Example: @fldProductCode with the value O'Neil becomes fldProductCode =
                        ' 'O''Neil'; the quote is doubled as the Select syntax requires.
                        If TypeOf aspParam.Value Is String Then
                            lstParams.Add(aspParam.ParameterName.Substring(1) & " = '" & CType(aspParam.Value, String).Replace("'", "''") & "'")
                        ElseIf TypeOf aspParam.Value Is Boolean Then
                            ' Booleans are tested before IsNumeric so they keep the True/False
                            ' text that the filter expression accepts.
                            lstParams.Add(aspParam.ParameterName.Substring(1) & " = " & CType(aspParam.Value, Boolean))
                        ElseIf TypeOf aspParam.Value Is Date Then
                            ' Dates use # delimiters with an invariant, month-first layout and
                            ' seven fraction digits, so the current culture does not change the
                            ' filter text.
                            lstParams.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
                        ElseIf IsNumeric(aspParam.Value) Then
                            ' Invariant formatting keeps '.' as the decimal separator, so 2.5
                            ' stays 2.5 even under cultures that would write 2,5.
                            lstParams.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                        ElseIf TypeOf aspParam.Value Is Guid Then
                            ' Guids are written as quoted text in their standard hyphenated form.
                            lstParams.Add(aspParam.ParameterName.Substring(1) & " = '" & aspParam.Value.ToString & "'")
                        Else
                            ' Any other value type stops the lookup with this message, including
                            ' DBNull from the factories' Nothing case. A value of Nothing fails on
                            ' GetType instead and is wrapped by the catch.
                            Throw New ApplicationException("Cannot select by data type '" & aspParam.Value.GetType.ToString & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
                        End If
                    Next

                    ' Find records
                    adrResults = CType(dtTable.Select(String.Join(" AND ", lstParams.ToArray)), clsDrProductSuppliers())

                    ' Return first row
                    If adrResults Is Nothing OrElse adrResults.Length = 0 Then
                        ' No match gives Nothing rather than an exception, so callers must check
                        ' the result.
                        Return Nothing
                    Else
                        Return adrResults(0)
                    End If
                Catch exThread As Threading.ThreadAbortException
                    ' Thread aborts are rethrown as they are, so they are not wrapped.
                    Throw
                Catch ex As Exception
                    objPerf.Exception(ex)
                    Throw New ApplicationException("clsDbProductSuppliers.LookupDataRowFromTable: Error filtering data in table ""ProductSuppliers"": " & ex.Message, ex)
                End Try
            End Using
        End Function

    ''' <summary>
    ''' Builds its filter the same way as LookupDataRowFromTable, but copies every match into a new
    ''' clsDtProductSuppliers and returns it. No matches give an empty table rather than Nothing,
    ''' and dtTable itself is left unchanged.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtProductSuppliers, ByVal ParamArray aspParams() As SqlParameter) As clsDtProductSuppliers
            Using objPerf As New TraceObject()
                Dim lstParams As New List(Of String)
                Dim aspParam As SqlParameter
                Dim adrResults() As clsDrProductSuppliers
                Dim adrMatchingRow As clsDrProductSuppliers
                Dim dtMatchingTable As clsDtProductSuppliers

                Try
                    ' The result table is created before the loop, so it exists even when no row
                    ' matches.
                    dtMatchingTable = New clsDtProductSuppliers
                    ' Build parameter list
                    For Each aspParam In aspParams
                        If Not aspParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        End If
                        If TypeOf aspParam.Value Is String Then
                            lstParams.Add(aspParam.ParameterName.Substring(1) & " = '" & CType(aspParam.Value, String).Replace("'", "''") & "'")
                        ElseIf TypeOf aspParam.Value Is Boolean Then
                            lstParams.Add(aspParam.ParameterName.Substring(1) & " = " & CType(aspParam.Value, Boolean))
                        ElseIf TypeOf aspParam.Value Is Date Then
                            lstParams.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
                        ElseIf IsNumeric(aspParam.Value) Then
                            lstParams.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                        ElseIf TypeOf aspParam.Value Is Guid Then
                            lstParams.Add(aspParam.ParameterName.Substring(1) & " = '" & aspParam.Value.ToString & "'")
                        Else
                            Throw New ApplicationException("Cannot select by data type '" & aspParam.Value.GetType.ToString & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
                        End If
                    Next

                    ' Find records
                    adrResults = CType(dtTable.Select(String.Join(" AND ", lstParams.ToArray)), clsDrProductSuppliers())
                    If adrResults IsNot Nothing Then
                        For Each adrMatchingRow In adrResults
                            ' ImportRow copies the values and row state into the new table, so the
                            ' returned rows are separate from dtTable's rows.
                            dtMatchingTable.ImportRow(adrMatchingRow)
                        Next
                    End If
                Catch exThread As Threading.ThreadAbortException
                    Throw
                Catch ex As Exception
                    objPerf.Exception(ex)
                    Throw New ApplicationException("clsDbProductSuppliers.LookupDataTableFromTable: Error filtering data in table ""ProductSuppliers"": " & ex.Message, ex)
                End Try
                ' This line is reached only when no exception was thrown.
                Return dtMatchingTable
            End Using
        End Function

#End Region

#Region "Parameters"

    ''' <summary>
    ''' The key parameter is typed explicitly as uniqueidentifier. Its name matches the column, so
    ''' it works with every parameter-based method above.
    ''' </summary>
    Friend Shared Function ParamProductSuppliersID(ByVal guidProductSuppliersID As System.Guid) As SqlParameter
            Return New SqlParameter() With {.ParameterName = "@ProductSuppliersID",
                                            .SqlDbType = SqlDbType.UniqueIdentifier,
                                            .Value = guidProductSuppliersID}
        End Function

    ''' <summary>
    ''' Exact-value parameter; Nothing becomes DBNull so the command sends SQL NULL. In FillLike its
    ''' string value still produces a LIKE test, but without wildcards.
    ''' </summary>
    Friend Shared Function ParamfldProductCode(ByVal strfldProductCode As String) As SqlParameter
            Dim oParam As New SqlParameter With {.ParameterName = "@fldProductCode",
                                            .SqlDbType = SqlDbType.NVarChar}
            If strfldProductCode Is Nothing Then
                oParam.Value = System.DBNull.Value
            Else
                oParam.Value = strfldProductCode
            End If
            Return oParam
        End Function
    ''' <summary>
    ''' Builds a contains-search value for FillLike. Brackets, percent signs and underscores are
    ''' escaped as bracket classes so they match literally, and the result is wrapped in %. Example:
    ''' 5%_a[b becomes %5[%][_]a[[]b%. '[' must be escaped first, because escaping it later would
    ''' re-escape the brackets just added. A Nothing argument fails on Replace.
    ''' </summary>
    Friend Shared Function LikeParamfldProductCode(ByVal strfldProductCode As String) As SqlParameter
            Return New SqlParameter() With {.ParameterName = "@fldProductCode",
                                            .SqlDbType = SqlDbType.NVarChar,
                                            .Value = "%" & strfldProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
        End Function

    ''' <summary>
    ''' Follows the same pattern as ParamfldProductCode, for the supplier code column.
    ''' </summary>
    Friend Shared Function ParamfldSupplierCode(ByVal strfldSupplierCode As String) As SqlParameter
            Dim oParam As New SqlParameter With {.ParameterName = "@fldSupplierCode",
                                            .SqlDbType = SqlDbType.NVarChar}
            If strfldSupplierCode Is Nothing Then
                oParam.Value = System.DBNull.Value
            Else
                oParam.Value = strfldSupplierCode
            End If
            Return oParam
        End Function
    ''' <summary>
    ''' Uses the same escaping and % wrapping as LikeParamfldProductCode.
    ''' </summary>
    Friend Shared Function LikeParamfldSupplierCode(ByVal strfldSupplierCode As String) As SqlParameter
            Return New SqlParameter() With {.ParameterName = "@fldSupplierCode",
                                            .SqlDbType = SqlDbType.NVarChar,
                                            .Value = "%" & strfldSupplierCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
        End Function

    ''' <summary>
    ''' An empty Nullable maps to DBNull; otherwise the boxed Integer is sent as int, and Lookup
    ''' treats it as a number.
    ''' </summary>
    Friend Shared Function ParamProductSuppliersOrder(ByVal intProductSuppliersOrder As System.Nullable(Of Int32)) As SqlParameter
            Dim oParam As New SqlParameter With {.ParameterName = "@ProductSuppliersOrder",
                                            .SqlDbType = SqlDbType.Int}
            If Not intProductSuppliersOrder.HasValue Then
                oParam.Value = System.DBNull.Value
            Else
                oParam.Value = intProductSuppliersOrder
            End If
            Return oParam
        End Function


    ''' <summary>
    ''' Exact-value parameter for the code column; Nothing becomes DBNull.
    ''' </summary>
    Friend Shared Function ParamProductSuppliersCode(ByVal strProductSuppliersCode As String) As SqlParameter
            Dim oParam As New SqlParameter With {.ParameterName = "@ProductSuppliersCode",
                                            .SqlDbType = SqlDbType.NVarChar}
            If strProductSuppliersCode Is Nothing Then
                oParam.Value = System.DBNull.Value
            Else
                oParam.Value = strProductSuppliersCode
            End If
            Return oParam
        End Function
    ''' <summary>
    ''' Uses the same escaping and % wrapping as the other LikeParam factories.
    ''' </summary>
    Friend Shared Function LikeParamProductSuppliersCode(ByVal strProductSuppliersCode As String) As SqlParameter
            Return New SqlParameter() With {.ParameterName = "@ProductSuppliersCode",
                                            .SqlDbType = SqlDbType.NVarChar,
                                            .Value = "%" & strProductSuppliersCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
        End Function

    ''' <summary>
    ''' Bit parameter; an empty Nullable maps to DBNull. Its Boolean value also lets the Lookup
    ''' methods build a True/False filter term.
    ''' </summary>
    Friend Shared Function ParamProductSuppliersIsActive(ByVal blnProductSuppliersIsActive As System.Nullable(Of Boolean)) As SqlParameter
            Dim oParam As New SqlParameter With {.ParameterName = "@ProductSuppliersIsActive",
                                            .SqlDbType = SqlDbType.Bit}
            If Not blnProductSuppliersIsActive.HasValue Then
                oParam.Value = System.DBNull.Value
            Else
                oParam.Value = blnProductSuppliersIsActive
            End If
            Return oParam
        End Function


#End Region

    Partial Public Class clsDtProductSuppliers
        Inherits TypedTableBase(Of clsDrProductSuppliers)

        ''' <summary>
        ''' Names the table ProductSuppliers, the same name the Fill methods use, and runs InitClass
        ''' between BeginInit and EndInit so the setup is applied as one initialization.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "ProductSuppliers"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from an existing table, but no columns or rows.
        ''' CaseSensitive, Locale and Namespace are copied only where they differ from the owning
        ''' DataSet's values, so table.DataSet must not be Nothing. Prefix and MinimumCapacity are
        ''' always copied.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Deserialization constructor: the base class restores the table, and InitVars runs
        ''' afterwards.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Each column property returns its stored DataColumn field as it is.
        ''' </summary>
        Public ReadOnly Property ProductSuppliersIDColumn() As DataColumn
            Get
                Return m_dcProductSuppliersID
            End Get
        End Property

        Public ReadOnly Property fldProductCodeColumn() As DataColumn
            Get
                Return m_dcfldProductCode
            End Get
        End Property

        Public ReadOnly Property fldSupplierCodeColumn() As DataColumn
            Get
                Return m_dcfldSupplierCode
            End Get
        End Property

        Public ReadOnly Property ProductSuppliersOrderColumn() As DataColumn
            Get
                Return m_dcProductSuppliersOrder
            End Get
        End Property

        Public ReadOnly Property ProductSuppliersCodeColumn() As DataColumn
            Get
                Return m_dcProductSuppliersCode
            End Get
        End Property

        Public ReadOnly Property ProductSuppliersIsActiveColumn() As DataColumn
            Get
                Return m_dcProductSuppliersIsActive
            End Get
        End Property

        ''' <summary>
        ''' Rows still holds rows marked Deleted, so they are included in this count.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Typed indexer: an index outside 0 to Count - 1 throws, and the cast needs the row to be
        ''' a clsDrProductSuppliers.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrProductSuppliers
            Get
                Return CType(Me.Rows(index), clsDrProductSuppliers)
            End Get
        End Property


    End Class

End Class
