' Reads, deletes and filters rows of the OPERATOR table, and builds the SqlParameter objects that
' feed those operations. The Param and LikeParam builders name each parameter after a column with
' a leading '@'. The Fill, Delete and Lookup methods strip that '@' to get the column name, turn
' each supplied parameter into one condition, and join the conditions with AND, so a parameter's
' name decides which column it tests. Fill methods load rows from SQL Server into the dataset's
' OPERATOR table, the Lookup methods filter an already loaded typed table in memory, and the
' Delete overloads take either an operator code or a parameter list and either open their own
' connection or use the caller's connection, with or without a transaction. These methods run
' inside a performance trace and rethrow failures as ApplicationException with the method name,
' while ResolveOperator instead returns an empty string on failure.
Partial Public NotInheritable Class clsDbOPERATOR

    ''' <summary>
    ''' Loads the operator rows that match every supplied parameter into dsDataSet, sorted by
    ''' strOrderBy, on the caller's connection and optional transaction. String-valued parameters
    ''' are matched with LIKE and all others with equality, so a value from a LikeParam builder such
    ''' as "%smi%" finds any name containing "smi". With no parameters every row is loaded.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                                   ByVal scConnection As SqlClient.SqlConnection, _
                                   ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())
        Using tmrTrace As New modPerformance.TraceObject ' Register performance trace (closing bracket of this "Using" will automatically call tmrTrace.Dispose to trace execution time)
            Try
                Dim strSelectSQL As String
                strSelectSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]" ' selects all, plus "WHERE" clause if required
                Dim astrLikeStatements As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The column name is taken from the parameter name, so the '@' is required;
                    ' this ApplicationException is caught by the general handler below and wrapped
                    ' again with the method prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A plain Param string has no wildcards added, so its LIKE test matches the
                    ' whole value rather than a part of it.
                    If TypeOf spParam.Value Is String Then ' For strings append LIKE semantics
                        ' Trim removes the '@' to give the column name, e.g. @fldOperatorName
                        ' yields "[fldOperatorName] LIKE @fldOperatorName".
                        astrLikeStatements.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrLikeStatements.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam ' Next parameter
                ' Skipping the WHERE keyword when the list is empty keeps the statement valid; two
                ' parameters give e.g. " WHERE [fldOperatorName] LIKE @fldOperatorName AND
                ' [fldOperatorActive] = @fldOperatorActive".
                If astrLikeStatements.Count > 0 Then
                    strSelectSQL &= " WHERE " & Join(astrLikeStatements.ToArray, " AND ")
                End If
                ' strOrderBy is appended verbatim after ORDER BY, so it must be a non-empty valid
                ' column list; an empty value leaves ORDER BY with nothing after it, and the query
                ' fails with a wrapped error.
                strSelectSQL &= " ORDER BY " & strOrderBy ' Order by clause
                Using scmdSelectCommand As New SqlClient.SqlCommand(strSelectSQL, scConnection, stTransaction) ' Initialise data adapter using the table adapter
                    ' A query running past this limit raises a SqlException, which the handler
                    ' below wraps in an ApplicationException.
                    scmdSelectCommand.CommandTimeout = 5 ' Set timeout of 5 seconds
                    ' The same parameter objects that produced the WHERE text are attached, so
                    ' names and values line up; an SqlParameter can belong to only one command's
                    ' collection, so parameters already attached to another command make this call
                    ' throw.
                    scmdSelectCommand.Parameters.AddRange(aspParams) ' Add all parameters
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdSelectCommand)
                        ' Fill adds the rows to the dataset's OPERATOR table, creating it if
                        ' absent, and opens a closed connection and closes it again; when a
                        ' transaction is given it must belong to this connection, which must then
                        ' already be open.
                        sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are recorded on the trace and rethrown as they are, so they are
                ' never turned into ApplicationException.
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                ' Other failures are recorded and wrapped, keeping the original as the inner
                ' exception so its details survive.
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the single operator row whose code equals shtfldOperatorCode into dsDataSet on the
    ''' caller's connection and optional transaction; a code with no row adds nothing and raises no
    ''' error.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal shtfldOperatorCode As Short)
        Using tmrTrace As New modPerformance.TraceObject ' Register performance trace (closing bracket of this "Using" will automatically call tmrTrace.Dispose to trace execution time)
            Try
                Dim strSelectSQL As String
                strSelectSQL = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode" ' selects all, plus "WHERE" clause if required
                Using scmdSelectCommand As New SqlClient.SqlCommand(strSelectSQL, scConnection, stTransaction) ' Initialise data adapter using the table adapter
                    scmdSelectCommand.CommandTimeout = 5 ' Set timeout of 5 seconds
                    ' AddWithValue infers SmallInt from the Short value, matching the type
                    ' ParamfldOperatorCode sets explicitly.
                    scmdSelectCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode) ' @fldOperatorCode - Operator Code

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmdSelectCommand)
                        ' Rows are added to the OPERATOR table already in the dataset; calling
                        ' this again for the same code refreshes the matching row if the table has
                        ' a primary key, and otherwise adds the row a second time.
                        sdaDataAdapter.Fill(dsDataSet, "OPERATOR")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Fill: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Deletes the operator with the given code on a new connection built from
    ''' g_strConnectionString, so the delete commits on its own and is not part of any transaction
    ''' the caller holds. Deleting a code that has no row affects nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal shtfldOperatorCode As Short)
        Using tmrTrace As New modPerformance.TraceObject ' Register performance trace (closing bracket of this "Using" will automatically call tmrTrace.Dispose to trace execution time)
            Try
                Dim strDeleteSQL As String
                strDeleteSQL = "DELETE FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmdDeleteCommand As New SqlClient.SqlCommand(strDeleteSQL, scnConnection)
                        scmdDeleteCommand.CommandTimeout = 5 ' Set timeout of 5 seconds
                        scmdDeleteCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode) ' @fldOperatorCode - Operator Code

                        ' The affected row count returned by ExecuteNonQuery is discarded, so
                        ' callers cannot tell whether a row existed.
                        scmdDeleteCommand.ExecuteNonQuery()
                    End Using
                    scnConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                ' Any failure, including a failed connection open, is recorded on the trace and
                ' rethrown wrapped with the method prefix.
                Throw New ApplicationException("clsDbOPERATOR.Delete: Error deleting data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using

    End Sub


    ''' <summary>
    ''' Deletes the rows matching every supplied parameter, using equality for all value types, on
    ''' its own connection. Called with no parameters, the statement has no WHERE clause and deletes
    ''' every row in the table.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlClient.SqlParameter())
        Using tmrTrace As New modPerformance.TraceObject ' Register performance trace (closing bracket of this "Using" will automatically call tmrTrace.Dispose to trace execution time)
            Try
                Dim strDeleteSQL As String
                strDeleteSQL = "DELETE FROM [OPERATOR]"

                Dim astrLikeStatements As New List(Of String)

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    For Each spParam As SqlClient.SqlParameter In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        ' Unlike FillLikeSort, strings are compared with '=' here, so a value from
                        ' a LikeParam builder such as "%ab%" is matched literally, percent signs
                        ' included.
                        astrLikeStatements.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next
                    If astrLikeStatements.Count > 0 Then
                        strDeleteSQL &= " WHERE " & Join(astrLikeStatements.ToArray, " AND ")
                    End If
                    Using scmdDeleteCommand As New SqlClient.SqlCommand(strDeleteSQL, scnConnection)
                        scmdDeleteCommand.CommandTimeout = 5 ' Set timeout of 5 seconds
                        ' Parameters are attached after the WHERE text is built from their names;
                        ' none may already belong to another command's collection.
                        scmdDeleteCommand.Parameters.AddRange(aspParams) ' Add all parameters

                        scmdDeleteCommand.ExecuteNonQuery()
                    End Using
                    scnConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Delete: Error deleting data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using

    End Sub


    ''' <summary>
    ''' Deletes the operator with the given code on the caller's connection, which must already be
    ''' open. Because the command has no transaction, it fails if that connection has a pending
    ''' local transaction, and the overload that takes stTransaction must be used instead.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal shtfldOperatorCode As Short)
        Using tmrTrace As New modPerformance.TraceObject ' Register performance trace (closing bracket of this "Using" will automatically call tmrTrace.Dispose to trace execution time)
            Try
                Dim strDeleteSQL As String
                strDeleteSQL = "DELETE FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scmdDeleteCommand As New SqlClient.SqlCommand(strDeleteSQL, scConnection)
                    scmdDeleteCommand.CommandTimeout = 5 ' Set timeout of 5 seconds
                    scmdDeleteCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode) ' @fldOperatorCode - Operator Code

                    scmdDeleteCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Delete: Error deleting data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the rows matching every parameter by equality on the caller's open connection
    ''' without a transaction; an empty parameter array deletes every row.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter())
        Using tmrTrace As New modPerformance.TraceObject ' Register performance trace (closing bracket of this "Using" will automatically call tmrTrace.Dispose to trace execution time)
            Try
                Dim strDeleteSQL As String
                strDeleteSQL = "DELETE FROM [OPERATOR]"

                Dim astrLikeStatements As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' All names are checked while the text is built, so an unprefixed name fails
                    ' before anything is executed.
                    astrLikeStatements.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If astrLikeStatements.Count > 0 Then
                    strDeleteSQL &= " WHERE " & Join(astrLikeStatements.ToArray, " AND ")
                End If

                Using scmdDeleteCommand As New SqlClient.SqlCommand(strDeleteSQL, scConnection)
                    scmdDeleteCommand.CommandTimeout = 5 ' Set timeout of 5 seconds
                    scmdDeleteCommand.Parameters.AddRange(aspParams) ' Add all parameters

                    scmdDeleteCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Delete: Error deleting data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Deletes the operator with the given code inside stTransaction, so the removal is committed
    ''' or rolled back with the caller's other work; the transaction must belong to scConnection.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal shtfldOperatorCode As Short)
        Using tmrTrace As New modPerformance.TraceObject ' Register performance trace (closing bracket of this "Using" will automatically call tmrTrace.Dispose to trace execution time)
            Try
                Dim strDeleteSQL As String
                strDeleteSQL = "DELETE FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scmdDeleteCommand As New SqlClient.SqlCommand(strDeleteSQL, scConnection, stTransaction)
                    scmdDeleteCommand.CommandTimeout = 5 ' Set timeout of 5 seconds
                    scmdDeleteCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode) ' @fldOperatorCode - Operator Code

                    scmdDeleteCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Delete: Error deleting data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Transactional form of the parameter-list delete: each parameter adds an equality test joined
    ''' with AND, and an empty array removes every row within the transaction.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())
        Using tmrTrace As New modPerformance.TraceObject ' Register performance trace (closing bracket of this "Using" will automatically call tmrTrace.Dispose to trace execution time)
            Try
                Dim strDeleteSQL As String
                strDeleteSQL = "DELETE FROM [OPERATOR]"

                Dim astrLikeStatements As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    astrLikeStatements.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If astrLikeStatements.Count > 0 Then
                    strDeleteSQL &= " WHERE " & Join(astrLikeStatements.ToArray, " AND ")
                End If

                ' Binding the command to stTransaction is needed whenever scConnection has a
                ' pending local transaction, or ExecuteNonQuery throws.
                Using scmdDeleteCommand As New SqlClient.SqlCommand(strDeleteSQL, scConnection, stTransaction)
                    scmdDeleteCommand.CommandTimeout = 5 ' Set timeout of 5 seconds
                    scmdDeleteCommand.Parameters.AddRange(aspParams) ' Add all parameters

                    scmdDeleteCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Delete: Error deleting data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using

    End Sub


    ''' <summary>
    ''' Finds the first row of an already loaded typed table that matches every parameter, without
    ''' touching the database, and returns Nothing when none matches. Each parameter becomes a
    ''' DataTable.Select filter term with its value written into the expression text, so only the
    ''' value types handled below can be used.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbOPERATOR.clsDtOPERATOR, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDbOPERATOR.clsDrOPERATOR
        Using tmrTrace As New modPerformance.TraceObject ' Register performance trace (closing bracket of this "Using" will automatically call tmrTrace.Dispose to trace execution time)
            Dim lsWhereStatement As New List(Of String)
            Try
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Strings are quoted with embedded single quotes doubled, e.g. O'Neil gives
                    ' "fldOperatorName = 'O''Neil'"; no wildcards apply, since the test is '='.
                    If TypeOf spParam.Value Is String Then
                        lsWhereStatement.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' Booleans are written as True or False, which the filter expression
                        ' syntax accepts as literals.
                        lsWhereStatement.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is Date Then
                        ' Dates are tested before numbers and formatted with the invariant
                        ' culture, so the text does not depend on the machine's regional settings.
                        lsWhereStatement.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' Numbers are written with the invariant culture, so the decimal separator
                        ' is always a point, e.g. 12.5 rather than 12,5.
                        lsWhereStatement.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' A Guid is written in quotes in its standard string form.
                        lsWhereStatement.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        ' Any other value type stops the lookup. This includes DBNull.Value, which
                        ' the Param builders set for Nothing inputs, while a value of Nothing
                        ' fails on GetType instead; both are wrapped by the handler below.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Terms are joined with AND; with no parameters the filter is empty and Select
                ' returns all rows, so the table's first row comes back. When several rows match,
                ' only the first returned is used.
                Dim aclsResults As clsDbOPERATOR.clsDrOPERATOR() = dtTable.Select(String.Join(" AND ", lsWhereStatement.ToArray))
                If aclsResults Is Nothing OrElse aclsResults.Length = 0 Then Return Nothing
                Return aclsResults(0)

            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.LookupDataRowFromTable: Error filtering data in table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the same filtering as LookupDataRowFromTable, but copies every matching row into a
    ''' new table of the same type; the result is an empty table, not Nothing, when nothing matches.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDbOPERATOR.clsDtOPERATOR, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDbOPERATOR.clsDtOPERATOR
        Using tmrTrace As New modPerformance.TraceObject ' Register performance trace (closing bracket of this "Using" will automatically call tmrTrace.Dispose to trace execution time)

            Dim lsWhereStatement As New List(Of String)
            Dim spParam As SqlClient.SqlParameter
            Dim aclsResults As clsDbOPERATOR.clsDrOPERATOR()
            Dim drResult As clsDbOPERATOR.clsDrOPERATOR
            Dim dtFilteredTable As clsDbOPERATOR.clsDtOPERATOR

            Try
                ' A fresh table is created so the result does not share rows with dtTable.
                dtFilteredTable = New clsDbOPERATOR.clsDtOPERATOR

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lsWhereStatement.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lsWhereStatement.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is Date Then
                        lsWhereStatement.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lsWhereStatement.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lsWhereStatement.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                aclsResults = dtTable.Select(String.Join(" AND ", lsWhereStatement.ToArray))
                If Not aclsResults Is Nothing Then
                    For Each drResult In aclsResults
                        ' ImportRow copies the row's values and state into the new table, so edits
                        ' to the returned rows do not change dtTable.
                        dtFilteredTable.ImportRow(drResult)
                    Next
                End If

            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.LookupDataTableFromTable: Error filtering data in table ""OPERATOR"": " & ex.Message, ex)
            End Try
            ' Returned after the Try so that only the normal path reaches it; every failure leaves
            ' through the wrapped exception instead.
            Return dtFilteredTable
        End Using
    End Function


    ''' <summary>
    ''' Builds the operator code parameter, typed SmallInt to match a Short; its name supplies the
    ''' column name in the Fill, Delete and Lookup methods.
    ''' </summary>
    Friend Shared Function ParamfldOperatorCode(ByVal shtfldOperatorCode As Short) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorCode"
        spParam.SqlDbType = SqlDbType.SmallInt
        spParam.Value = shtfldOperatorCode
        Return spParam
    End Function

    ''' <summary>
    ''' Exact-value name parameter; a Nothing input is stored as it is, not converted to
    ''' DBNull.Value as the password and domain builders do.
    ''' </summary>
    Friend Shared Function ParamfldOperatorName(ByVal strfldOperatorName As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorName"
        spParam.SqlDbType = SqlDbType.VarChar
        spParam.Value = strfldOperatorName
        Return spParam
    End Function

    ''' <summary>
    ''' Wraps the name in % so LIKE matches it anywhere in the column, and brackets any % in the
    ''' input so it matches a literal percent sign: "50%" becomes "%50[%]%". The input must not be
    ''' Nothing, since Replace is called on it.
    ''' </summary>
    Friend Shared Function LikeParamfldOperatorName(ByVal strfldOperatorName As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorName"
        spParam.SqlDbType = SqlDbType.VarChar
        spParam.Value = "%" & strfldOperatorName.Replace("%", "[%]") & "%"
        Return spParam
    End Function

    ''' <summary>
    ''' Nothing becomes DBNull.Value so the parameter sends SQL NULL; an empty string is sent as an
    ''' empty string.
    ''' </summary>
    Friend Shared Function ParamfldOperatorPassword(ByVal strfldOperatorPassword As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorPassword"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldOperatorPassword Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldOperatorPassword
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same wildcard wrapping as LikeParamfldOperatorName, applied to the password column; the
    ''' input must not be Nothing.
    ''' </summary>
    Friend Shared Function LikeParamfldOperatorPassword(ByVal strfldOperatorPassword As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorPassword"
        spParam.SqlDbType = SqlDbType.VarChar
        spParam.Value = "%" & strfldOperatorPassword.Replace("%", "[%]") & "%"
        Return spParam
    End Function

    ''' <summary>
    ''' Boolean flags are sent as Bit; FillLikeSort compares them with '=' because their value is
    ''' not a string.
    ''' </summary>
    Friend Shared Function ParamfldOperatorMaster(ByVal blnfldOperatorMaster As Boolean) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorMaster"
        spParam.SqlDbType = SqlDbType.Bit
        spParam.Value = blnfldOperatorMaster
        Return spParam
    End Function

    Friend Shared Function ParamfldOperatorActive(ByVal blnfldOperatorActive As Boolean) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorActive"
        spParam.SqlDbType = SqlDbType.Bit
        spParam.Value = blnfldOperatorActive
        Return spParam
    End Function

    ''' <summary>
    ''' Nothing is sent as DBNull.Value; the Lookup methods reject a parameter holding that value.
    ''' </summary>
    Friend Shared Function ParamfldOperatorDomainUser(ByVal strfldOperatorDomainUser As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorDomainUser"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldOperatorDomainUser Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldOperatorDomainUser
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same wildcard wrapping and bracketing of % as the other LikeParam builders.
    ''' </summary>
    Friend Shared Function LikeParamfldOperatorDomainUser(ByVal strfldOperatorDomainUser As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorDomainUser"
        spParam.SqlDbType = SqlDbType.VarChar
        spParam.Value = "%" & strfldOperatorDomainUser.Replace("%", "[%]") & "%"
        Return spParam
    End Function

    ''' <summary>
    ''' Same mapping of Nothing to DBNull.Value as the other optional text columns.
    ''' </summary>
    Friend Shared Function ParamfldOperatorMSAGraderCode(ByVal strfldOperatorMSAGraderCode As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorMSAGraderCode"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldOperatorMSAGraderCode Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldOperatorMSAGraderCode
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamfldOperatorMSAGraderCode(ByVal strfldOperatorMSAGraderCode As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorMSAGraderCode"
        spParam.SqlDbType = SqlDbType.VarChar
        spParam.Value = "%" & strfldOperatorMSAGraderCode.Replace("%", "[%]") & "%"
        Return spParam
    End Function

    Friend Shared Function ParamfldOperatorDomainIdentifier(ByVal strfldOperatorDomainIdentifier As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorDomainIdentifier"
        spParam.SqlDbType = SqlDbType.VarChar
        If strfldOperatorDomainIdentifier Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldOperatorDomainIdentifier
        End If
        Return spParam
    End Function

    Friend Shared Function LikeParamfldOperatorDomainIdentifier(ByVal strfldOperatorDomainIdentifier As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorDomainIdentifier"
        spParam.SqlDbType = SqlDbType.VarChar
        spParam.Value = "%" & strfldOperatorDomainIdentifier.Replace("%", "[%]") & "%"
        Return spParam
    End Function

    ''' <summary>
    ''' A Nullable Guid with no value becomes DBNull.Value; otherwise the boxed value is the Guid
    ''' itself, which the Lookup methods accept through their Guid branch.
    ''' </summary>
    Friend Shared Function ParamOperatorPreviledge(ByVal guidOperatorPreviledge As Guid?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@OperatorPreviledge"
        spParam.SqlDbType = SqlDbType.UniqueIdentifier
        If guidOperatorPreviledge Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = guidOperatorPreviledge
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' A Nullable Integer with no value sends NULL; a value boxes to a plain Integer, which the
    ''' Lookup methods treat as numeric.
    ''' </summary>
    Friend Shared Function ParamfldOperatorTimeoutMinutes(ByVal intfldOperatorTimeoutMinutes As Integer?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@fldOperatorTimeoutMinutes"
        spParam.SqlDbType = SqlDbType.Int
        If intfldOperatorTimeoutMinutes Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = intfldOperatorTimeoutMinutes
        End If
        Return spParam
    End Function


    ''' <summary>
    ''' Returns the name of the operator whose code equals strOperatorCode. It returns an empty
    ''' string when no row matches, when the name is NULL, or when any error other than a thread
    ''' abort occurs. Ordinary errors are only recorded on the trace, so callers cannot tell a
    ''' failure from a missing operator.
    ''' </summary>
    Friend Shared Function ResolveOperator(ByVal strOperatorCode As String) As String
        Using tmrTrace As New modPerformance.TraceObject
            Dim strOperatorName As String = ""
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldOperatorName] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmdSQLCommand As New SqlClient.SqlCommand(strSQL, scnConnection)
                        ' AddWithValue sends the code as text, so a value that is not a valid code
                        ' either matches nothing or fails on the server, and in both cases an
                        ' empty string is returned.
                        scmdSQLCommand.Parameters.AddWithValue("@fldOperatorCode", strOperatorCode)
                        ' ExecuteScalar gives Nothing when no row is found and DBNull when the
                        ' name is NULL; both leave the empty default in place.
                        Dim objResponse As Object = scmdSQLCommand.ExecuteScalar
                        If Not objResponse Is Nothing AndAlso Not TypeOf objResponse Is DBNull Then
                            strOperatorName = CStr(objResponse)
                        End If
                    End Using
                    scnConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are traced and rethrown rather than falling into the silent
                ' handler below.
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                ' Do nothing if error
            End Try
            Return strOperatorName
        End Using
    End Function

End Class
