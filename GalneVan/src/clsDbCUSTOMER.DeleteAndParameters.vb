' Deletes rows from the CUSTOMER table, filters already-loaded CUSTOMER tables in memory, and
' builds the SqlParameter objects that both of those rely on. Each Delete and Lookup overload
' takes its criteria as SqlParameters whose names start with "@". Stripping the "@" from a name
' gives the column name, so a parameter from one of the Param… builders below becomes a "column =
' value" term. The Delete overloads differ only in who owns the connection: the first two open and
' close their own, and the rest run on a connection the caller passes in, with or without a
' SqlTransaction. Every method reports a failure to its TraceObject and rethrows it as an
' ApplicationException that names the table, except a ThreadAbortException, which passes through
' as it is.
Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbCUSTOMER

#Region "Methods - Native Data Access"

    ''' <summary>
    ''' Delete a row from the CUSTOMER table.
    ''' </summary>
    Friend Shared Sub Delete( _
                    ByVal lngfldCustomerID As System.Int64 _
             )
        ' The Using block keeps the trace object for exactly this call and disposes it even when
        ' an exception leaves the method.
        Using otiEntering As New TraceObject

            Try
                ' Create the SQL statement
                Const strSql As String = "DELETE FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"

                ' Execute the statement.
                Using scConn As New SqlConnection(modGlobals.g_strConnectionString)
                    ' This overload owns the connection: it builds one from the shared connection
                    ' string, opens it here and releases it when the Using block ends.
                    scConn.Open()
                    Using scCmd As New SqlCommand(strSql, scConn)
                        ' CommandTimeout is in seconds, so a delete that takes longer than 5
                        ' seconds raises a SqlException, which the general catch below wraps.
                        scCmd.CommandTimeout = 5
                        ' The name passed to AddWithValue must match the @fldCustomerID
                        ' placeholder in strSql exactly; AddWithValue infers BigInt from the Int64
                        ' argument.
                        scCmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

                        ' The affected-row count is discarded, so an ID that matches no row
                        ' completes silently with zero rows deleted rather than raising an error.
                        scCmd.ExecuteNonQuery()
                    End Using
                    ' Close runs only when the delete succeeds; on an exception the enclosing
                    ' Using still disposes the connection, so it is released either way.
                    scConn.Close()
                End Using

            Catch thrExc As Threading.ThreadAbortException
                ' This catch comes before the general Exception catch so that a thread abort is
                ' traced and rethrown with its original stack instead of being wrapped.
                otiEntering.Exception(thrExc)
                Throw

            Catch excError As Exception
                otiEntering.Exception(excError)

                ' Every other failure becomes an ApplicationException that carries the table name
                ' and keeps the original exception as InnerException, so callers catching
                ' SqlException here will not see one directly.
                Throw New ApplicationException( _
                        "clsDbCUSTOMER.Delete: Error deleting data from table ""CUSTOMER"": " & _
                        excError.Message, excError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete rows from the CUSTOMER table that match a criteria.
    ''' </summary>
    Friend Shared Sub Delete( _
            ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter _
        )
        ' Builds the WHERE clause from the parameter names alone: each parameter adds one equality
        ' term, and all terms are joined with AND.
        Using otiEntering As New TraceObject

            ' Holds one "[column] = @placeholder" term per parameter, in the order the parameters
            ' were passed.
            Dim astrWhere As New List(Of String)

            Try
                ' Create the SQL statement
                Dim strSql As String = "DELETE FROM [CUSTOMER]"

                ' Execute the statement.
                Using scConn As New SqlConnection(modGlobals.g_strConnectionString)
                    ' The connection is opened before the parameter names are checked, so a bad
                    ' name still costs a connection open before the exception is thrown.
                    scConn.Open()

                    For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                        ' The leading "@" is required because the name is used twice, once as the
                        ' SQL placeholder and once, stripped, as the column name. The
                        ' ApplicationException thrown here is caught by the general catch below
                        ' and wrapped a second time.
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException( _
                                "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                            )
                        End If

                        ' Trim strips "@" from both ends of the name, so "@fldCustomerCity"
                        ' produces "[fldCustomerCity] = @fldCustomerCity". The value never enters
                        ' the SQL text; only the name does.
                        astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & _
                                spParam.ParameterName)
                    Next

                    ' With no parameters, no WHERE clause is appended and the statement is a plain
                    ' DELETE FROM [CUSTOMER], which removes every row in the table.
                    If astrWhere.Count > 0 Then
                        ' For example, city and active parameters give "DELETE FROM [CUSTOMER]
                        ' WHERE [fldCustomerCity] = @fldCustomerCity AND [fldCustomerActive] =
                        ' @fldCustomerActive".
                        strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                    End If

                    Using scCmd As New SqlCommand(strSql, scConn)
                        scCmd.CommandTimeout = 5
                        ' The same SqlParameter objects are attached to this command. ADO.NET lets
                        ' a parameter belong to only one parameter collection at a time, so each
                        ' call needs fresh parameter objects, such as those returned by the Param…
                        ' builders.
                        scCmd.Parameters.AddRange(aspParams)

                        ' A parameter holding DBNull.Value gives "column = NULL", which under
                        ' default ANSI_NULLS settings matches no row, so such a criterion deletes
                        ' nothing.
                        scCmd.ExecuteNonQuery()
                    End Using
                    scConn.Close()
                End Using

            Catch thrExc As Threading.ThreadAbortException
                otiEntering.Exception(thrExc)
                Throw

            Catch excError As Exception
                otiEntering.Exception(excError)

                Throw New ApplicationException( _
                        "clsDbCUSTOMER.Delete: Error deleting data from table ""CUSTOMER"": " & _
                        excError.Message, excError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete a row from the CUSTOMER table using a db connection
    ''' which may already have a transaction in progress.
    ''' </summary>
    Friend Shared Sub Delete( _
                    ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                    ByVal lngfldCustomerID As System.Int64 _
             )
        ' The caller owns scConnection: it must already be open, and this method neither opens nor
        ' closes it.
        Using otiEntering As New TraceObject

            ' The command is given no Transaction. SqlClient rejects a command without one when
            ' the connection has a pending local transaction, so use the overload that takes a
            ' SqlTransaction in that case.
            Try
                ' Create the SQL statement
                Const strSql As String = "DELETE FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"

                ' Execute the statement.
                Using scCmd As New SqlCommand(strSql, scConnection)
                    ' This uses the same 5-second limit as the self-connecting overload.
                    scCmd.CommandTimeout = 5
                    scCmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

                    ' A missing ID affects zero rows and raises no error, just as in the first
                    ' overload.
                    scCmd.ExecuteNonQuery()
                End Using

            Catch thrExc As Threading.ThreadAbortException
                otiEntering.Exception(thrExc)
                Throw

            Catch excError As Exception
                otiEntering.Exception(excError)

                Throw New ApplicationException( _
                        "clsDbCUSTOMER.Delete: Error deleting data from table ""CUSTOMER"": " & _
                        excError.Message, excError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete rows from the CUSTOMER table using a db connection
    ''' which may already have a transaction in progress that 
    ''' match a criteria.
    ''' </summary>
    Friend Shared Sub Delete( _
                    ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                    ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter _
        )
        ' This works like the self-connecting criteria overload, but runs on a connection the
        ' caller has already opened and leaves it open afterwards.
        Using otiEntering As New TraceObject

            ' Collects the equality terms; its contents decide whether a WHERE clause is added at
            ' all.
            Dim astrWhere As New List(Of String)

            Try
                ' Create the SQL statement
                Dim strSql As String = "DELETE FROM [CUSTOMER]"

                ' Execute the statement.

                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    ' A name without the leading "@" stops the method before any SQL runs; the
                    ' exception is then wrapped again by the general catch.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                        )
                    End If

                    ' "@fldCustomerCode" becomes "[fldCustomerCode] = @fldCustomerCode"; only the
                    ' name reaches the SQL text, and the value travels as a parameter.
                    astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & _
                            spParam.ParameterName)
                Next

                ' With an empty parameter list, every row of CUSTOMER on this connection is
                ' deleted.
                If astrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                ' As in the single-ID overload on a caller's connection, no transaction is
                ' attached to this command.
                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 5
                    ' These parameter objects now belong to this command's collection, so the same
                    ' instances cannot be reused in a later call.
                    scCmd.Parameters.AddRange(aspParams)

                    scCmd.ExecuteNonQuery()
                End Using

            Catch thrExc As Threading.ThreadAbortException
                otiEntering.Exception(thrExc)
                Throw

            Catch excError As Exception
                otiEntering.Exception(excError)

                Throw New ApplicationException( _
                        "clsDbCUSTOMER.Delete: Error deleting data from table ""CUSTOMER"": " & _
                        excError.Message, excError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete a row from the CUSTOMER table using a db connection
    ''' which may already have a transaction in progress.
    ''' </summary>
    Friend Shared Sub Delete( _
                    ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                    ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                    ByVal lngfldCustomerID As System.Int64 _
             )
        ' This version pairs the caller's connection with the caller's SqlTransaction, so the
        ' delete commits or rolls back with the rest of that transaction.
        Using otiEntering As New TraceObject

            ' The transaction must belong to scConnection; SqlClient raises an error on a
            ' mismatch, and the general catch below wraps it.
            Try
                ' Create the SQL statement
                Const strSql As String = "DELETE FROM [CUSTOMER] WHERE [fldCustomerID] = @fldCustomerID"

                ' Execute the statement.
                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 5
                    ' The ID is bound as a BigInt parameter, so it never becomes part of the SQL
                    ' text.
                    scCmd.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

                    ' Inside a transaction the row is removed only if the caller later commits;
                    ' this method never commits or rolls back.
                    scCmd.ExecuteNonQuery()
                End Using

            Catch thrExc As Threading.ThreadAbortException
                otiEntering.Exception(thrExc)
                Throw

            Catch excError As Exception
                otiEntering.Exception(excError)

                Throw New ApplicationException( _
                        "clsDbCUSTOMER.Delete: Error deleting data from table ""CUSTOMER"": " & _
                        excError.Message, excError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete rows from the CUSTOMER table using a db connection
    ''' which may already have a transaction in progress that
    ''' match a criteria.
    ''' </summary>
    Friend Shared Sub Delete( _
                    ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                    ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                    ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter _
        )
        ' This is the criteria-driven delete inside the caller's transaction; the WHERE clause is
        ' built the same way as in the other criteria overloads.
        Using otiEntering As New TraceObject

            Dim astrWhere As New List(Of String)

            Try
                ' Create the SQL statement
                Dim strSql As String = "DELETE FROM [CUSTOMER]"

                ' Execute the statement.

                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    ' The "@" check runs before the command is created, so a bad name leaves the
                    ' transaction untouched.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                        )
                    End If

                    astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & _
                            spParam.ParameterName)
                Next

                ' With no parameters, the statement removes every CUSTOMER row within the caller's
                ' transaction.
                If astrWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                ' The command joins stTransaction, so commit or rollback stays with the caller.
                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 5
                    ' Parameters attached here stay owned by this command's collection; pass new
                    ' instances on each call.
                    scCmd.Parameters.AddRange(aspParams)

                    scCmd.ExecuteNonQuery()
                End Using

            Catch thrExc As Threading.ThreadAbortException
                otiEntering.Exception(thrExc)
                Throw

            Catch excError As Exception
                otiEntering.Exception(excError)

                Throw New ApplicationException( _
                        "clsDbCUSTOMER.Delete: Error deleting data from table ""CUSTOMER"": " & _
                        excError.Message, excError)
            End Try
        End Using
    End Sub
#End Region

#Region "Methods - FilterTable"

    ''' <summary>
    ''' Use the DataTable.Select method to filter a clsDtCUSTOMER to a clsDrCUSTOMER.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable( _
            ByVal dtTable As clsDbCUSTOMER.clsDtCUSTOMER, _
            ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter _
        ) As clsDbCUSTOMER.clsDrCUSTOMER
        ' Turns the parameters into a DataTable.Select filter expression and returns the first
        ' matching row, or Nothing when no row matches. Nothing is sent to the database.
        Using otiEntering As New TraceObject

            ' Unlike the Delete overloads, these terms embed the values themselves as literals in
            ' the filter text, not as placeholders.
            Dim astrWhere As New List(Of String)
            Try
                ' Filter the table
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    ' The "@" is needed because Substring(1) below drops exactly one leading
                    ' character to get the column name.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                        )
                    End If

                    ' Strings are checked before IsNumeric so that a digit-only string such as
                    ' "123" stays a quoted string literal. Single quotes are doubled, so O'Neil
                    ' becomes 'O''Neil'.
                    If TypeOf (spParam.Value) Is String Then
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = '" & _
                                CStr(spParam.Value).Replace("'", "''") & "'")

                    ElseIf TypeOf (spParam.Value) Is Boolean Then
                        ' CStr of a Boolean gives "True" or "False", which the Select expression
                        ' syntax accepts as boolean literals.
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = " & _
                                CStr(CBool(spParam.Value)))

                    ElseIf TypeOf (spParam.Value) Is Date Then
                        ' Date literals in Select expressions are written between # signs;
                        ' formatting with the invariant culture keeps the text independent of the
                        ' current culture.
                        astrWhere.Add(String.Format( _
                                    DateTimeFormatInfo.InvariantInfo, spParam.ParameterName.Substring(1) & " = #{0}#", _
                                    spParam.Value _
                                ))

                    ElseIf IsNumeric(spParam.Value) Then
                        ' Invariant formatting keeps the decimal separator a dot, so 1.5 becomes
                        ' "fldCustomerPoints = 1.5" rather than using a comma under some cultures.
                        astrWhere.Add(String.Format( _
                                    NumberFormatInfo.InvariantInfo, spParam.ParameterName.Substring(1) & " = {0}", _
                                    spParam.Value _
                                ))

                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        ' A Guid is written as a quoted string literal in its default hyphenated
                        ' form.
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = '" & _
                                spParam.Value.ToString() & "'")
                    Else
                        ' Any other value type ends here, including DBNull, so these lookups
                        ' cannot filter on NULL. A value of Nothing also reaches this branch and
                        ' fails on GetType. Either way, the general catch wraps the failure.
                        Throw New ApplicationException( _
                            "Cannot select by data type '" & spParam.Value.GetType.ToString & _
                            "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' The cast requires the array returned by Select to have clsDrCUSTOMER as its
                ' runtime element type; if it does not, an InvalidCastException is raised and
                ' wrapped. With no parameters, the filter is an empty string and every row is
                ' selected.
                Dim aDataRows As clsDbCUSTOMER.clsDrCUSTOMER() = _
                        DirectCast( _
                            dtTable.Select(String.Join(" AND ", astrWhere.ToArray)), _
                            clsDbCUSTOMER.clsDrCUSTOMER() _
                        )
                If aDataRows Is Nothing OrElse aDataRows.Length = 0 Then
                    Return Nothing
                End If

                ' Only the first row in Select's order is returned; any further matches are
                ' ignored.
                Return aDataRows(0)

            Catch thrExc As Threading.ThreadAbortException
                ' do not trace these
                Throw

            Catch excError As Exception
                ' Failures are traced and then wrapped with this method's name, so callers always
                ' receive an ApplicationException.
                otiEntering.Exception(excError)
                Throw New ApplicationException( _
                        "clsDbCUSTOMER.LookupDataRowFromTable: Error filtering data in table ""CUSTOMER"": " & _
                        excError.Message, excError)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Use the DataTable.Select method to filter a clsDtCUSTOMER to a clsDtCUSTOMER.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable( _
            ByVal dtTable As clsDbCUSTOMER.clsDtCUSTOMER, _
            ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter _
        ) As clsDbCUSTOMER.clsDtCUSTOMER
        ' This builds the same filter as LookupDataRowFromTable but copies every matching row into
        ' a new table. It never returns Nothing, only a possibly empty table.
        Using otiEntering As New TraceObject

            Dim astrWhere As New List(Of String)

            ' The new clsDtCUSTOMER gets its schema from its own constructor, so it is independent
            ' of dtTable.
            Try
                ' Create the new table
                Dim dtReturn As New clsDbCUSTOMER.clsDtCUSTOMER

                ' Filter the table
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    ' A name without the leading "@" aborts the lookup before any filtering
                    ' happens.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                        )
                    End If

                    ' The branch order matters: String, Boolean, Date, numeric, Guid. Moving the
                    ' numeric test earlier would turn numeric-looking strings into unquoted
                    ' numbers.
                    If TypeOf (spParam.Value) Is String Then
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = '" & _
                                CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf (spParam.Value) Is Boolean Then
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = " & _
                                CStr(CBool(spParam.Value)))
                    ElseIf TypeOf (spParam.Value) Is Date Then
                        astrWhere.Add(String.Format( _
                                    DateTimeFormatInfo.InvariantInfo, spParam.ParameterName.Substring(1) & " = #{0}#", _
                                    spParam.Value _
                                ))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' Whole and decimal numbers are both formatted with the invariant culture,
                        ' so a value of 42 gives "fldCustomerPoints = 42".
                        astrWhere.Add(String.Format( _
                                    NumberFormatInfo.InvariantInfo, spParam.ParameterName.Substring(1) & " = {0}", _
                                    spParam.Value _
                                ))
                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        astrWhere.Add(spParam.ParameterName.Substring(1) & " = '" & _
                                spParam.Value.ToString() & "'")
                    Else
                        ' Unsupported types, DBNull included, abort the whole lookup; no partial
                        ' result is returned.
                        Throw New ApplicationException( _
                            "Cannot select by data type '" & spParam.Value.GetType.ToString & _
                            "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Filter the rows into the new table
                Dim aDataRows As clsDbCUSTOMER.clsDrCUSTOMER() = _
                        DirectCast( _
                            dtTable.Select(String.Join(" AND ", astrWhere.ToArray)), _
                            clsDbCUSTOMER.clsDrCUSTOMER() _
                        )

                ' Select returns an empty array when nothing matches, so in that case the loop
                ' copies nothing and the table comes back empty.
                If Not aDataRows Is Nothing Then
                    ' Copy the rows into the new table
                    For Each drRow As clsDbCUSTOMER.clsDrCUSTOMER In aDataRows
                        ' ImportRow copies the row's values and row state into dtReturn and leaves
                        ' dtTable unchanged, so edits to the result do not affect the source.
                        dtReturn.ImportRow(drRow)
                    Next
                End If

                ' The returned table is a new instance owned by the caller.
                Return dtReturn

            Catch thrExc As Threading.ThreadAbortException
                ' do not trace these
                Throw

            Catch excError As Exception
                ' Errors from filtering or importing are traced and then rethrown as an
                ' ApplicationException with this method's name.
                otiEntering.Exception(excError)
                Throw New ApplicationException( _
                        "clsDbCUSTOMER.LookupDataTableFromTable: Error filtering data in table ""CUSTOMER"": " & _
                        excError.Message, excError)
            End Try

        End Using
    End Function

#End Region

#Region "Methods - SqlParameter"

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerID' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerID( _
            ByVal lngfldCustomerID As System.Int64 _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        ' Every builder uses the "@" plus column-name convention that the Delete and Lookup
        ' methods strip to get the column name.
        spReturn.ParameterName = "@fldCustomerID"
        ' The type is set explicitly instead of being inferred from the value; an Int64 ID maps to
        ' BigInt.
        spReturn.SqlDbType = SqlDbType.BigInt

        spReturn.Value = lngfldCustomerID

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerCode' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerCode( _
            ByVal strfldCustomerCode As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerCode"
        ' VarChar is set without a Size, so the value's length decides the size sent.
        spReturn.SqlDbType = SqlDbType.VarChar

        ' There is no Nothing check here, unlike the address and contact builders, so a missing
        ' code is not turned into DBNull.
        spReturn.Value = strfldCustomerCode

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerCode' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerCode( _
            ByVal strfldCustomerCode As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerCode"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' The value is wrapped for a contains-style match: "ab%c" becomes "%ab[%]c%", and the
        ' brackets make the inner % a literal for SQL LIKE. The argument must not be Nothing,
        ' because Replace is called on it directly.
        spReturn.Value = "%" & strfldCustomerCode.Replace("%", "[%]") & "%"

        ' The % signs only act as wildcards where the SQL compares with LIKE; the Delete overloads
        ' here compare with =, so there the % signs are matched as literal characters.
        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerName' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerName( _
            ByVal strfldCustomerName As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerName"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' As with the code builder, Nothing is passed through unchanged and not mapped to DBNull.
        spReturn.Value = strfldCustomerName

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerName' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerName( _
            ByVal strfldCustomerName As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerName"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' A name such as "50% off" becomes "%50[%] off%", so the inner % matches only a literal
        ' percent sign.
        spReturn.Value = "%" & strfldCustomerName.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerAddress' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerAddress( _
            ByVal strfldCustomerAddress As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerAddress"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' Nothing becomes DBNull.Value, the value ADO.NET sends as SQL NULL; an empty string stays
        ' an empty string.
        If strfldCustomerAddress Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerAddress
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerAddress' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerAddress( _
            ByVal strfldCustomerAddress As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerAddress"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' This throws on Nothing, unlike ParamfldCustomerAddress, which maps Nothing to DBNull.
        spReturn.Value = "%" & strfldCustomerAddress.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerCity' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerCity( _
            ByVal strfldCustomerCity As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerCity"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' The same Nothing-to-DBNull rule applies to the optional text columns from city onwards.
        If strfldCustomerCity Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerCity
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerCity' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerCity( _
            ByVal strfldCustomerCity As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerCity"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' The city fragment is wrapped in % signs, and any % inside it is escaped as [%].
        spReturn.Value = "%" & strfldCustomerCity.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerState' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerState( _
            ByVal strfldCustomerState As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerState"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' A Nothing state is sent as NULL instead of an empty string.
        If strfldCustomerState Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerState
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerState' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerState( _
            ByVal strfldCustomerState As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerState"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' "%" is escaped as "[%]" before the pattern is wrapped.
        spReturn.Value = "%" & strfldCustomerState.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerPostcode' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerPostcode( _
            ByVal strfldCustomerPostcode As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerPostcode"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' Nothing becomes DBNull.Value.
        If strfldCustomerPostcode Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerPostcode
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerPostcode' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerPostcode( _
            ByVal strfldCustomerPostcode As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerPostcode"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' Only % is bracketed here; other characters pass through into the pattern as given.
        spReturn.Value = "%" & strfldCustomerPostcode.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerTel' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerTel( _
            ByVal strfldCustomerTel As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerTel"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' An absent telephone number is sent as NULL.
        If strfldCustomerTel Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerTel
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerTel' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerTel( _
            ByVal strfldCustomerTel As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerTel"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' The argument must be non-Nothing because Replace is called on it directly.
        spReturn.Value = "%" & strfldCustomerTel.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerFax' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerFax( _
            ByVal strfldCustomerFax As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerFax"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' Nothing maps to DBNull.Value.
        If strfldCustomerFax Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerFax
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerFax' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerFax( _
            ByVal strfldCustomerFax As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerFax"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' The fax fragment is wrapped as "%fragment%", with any % inside it escaped.
        spReturn.Value = "%" & strfldCustomerFax.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerEmail' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerEmail( _
            ByVal strfldCustomerEmail As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerEmail"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' An absent email is sent as NULL.
        If strfldCustomerEmail Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerEmail
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerEmail' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerEmail( _
            ByVal strfldCustomerEmail As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerEmail"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' Only % is escaped before the pattern is wrapped; other characters pass through
        ' unchanged.
        spReturn.Value = "%" & strfldCustomerEmail.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerWeb' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerWeb( _
            ByVal strfldCustomerWeb As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerWeb"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' An absent web address is sent as NULL.
        If strfldCustomerWeb Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerWeb
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerWeb' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerWeb( _
            ByVal strfldCustomerWeb As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerWeb"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' The web fragment becomes "%fragment%", with % inside it escaped as [%].
        spReturn.Value = "%" & strfldCustomerWeb.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerABN' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerABN( _
            ByVal strfldCustomerABN As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerABN"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' Nothing maps to DBNull.Value.
        If strfldCustomerABN Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerABN
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerABN' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerABN( _
            ByVal strfldCustomerABN As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerABN"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' The pattern is built the same way as for the other LikeParam builders.
        spReturn.Value = "%" & strfldCustomerABN.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerContact1' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerContact1( _
            ByVal strfldCustomerContact1 As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerContact1"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' A missing first contact is sent as NULL.
        If strfldCustomerContact1 Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerContact1
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerContact1' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerContact1( _
            ByVal strfldCustomerContact1 As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerContact1"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' The argument must not be Nothing.
        spReturn.Value = "%" & strfldCustomerContact1.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerContact2' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerContact2( _
            ByVal strfldCustomerContact2 As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerContact2"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' A missing second contact is sent as NULL.
        If strfldCustomerContact2 Is Nothing Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = strfldCustomerContact2
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a "fuzzy" sql parameter for the 'fldCustomerContact2' field.
    ''' </summary>
    Friend Shared Function LikeParamfldCustomerContact2( _
            ByVal strfldCustomerContact2 As System.String _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerContact2"
        spReturn.SqlDbType = SqlDbType.VarChar

        ' "%" inside the fragment is escaped as "[%]".
        spReturn.Value = "%" & strfldCustomerContact2.Replace("%", "[%]") & "%"

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerActive' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerActive( _
            ByVal blnfldCustomerActive As System.Nullable(Of System.Boolean) _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerActive"
        ' Bit is the SQL Server type for this Boolean column.
        spReturn.SqlDbType = SqlDbType.[Bit]

        ' A Nullable without a value becomes DBNull.Value, so callers can pass Nothing to mean
        ' NULL.
        If Not blnfldCustomerActive.HasValue Then
            spReturn.Value = DBNull.Value
        Else
            ' A Nullable that has a value is boxed as its plain Boolean, so the parameter receives
            ' True or False.
            spReturn.Value = blnfldCustomerActive
        End If

        Return spReturn
    End Function

    ''' <summary>
    ''' Create a sql parameter for the 'fldCustomerPoints' field.
    ''' </summary>
    Friend Shared Function ParamfldCustomerPoints( _
            ByVal lngfldCustomerPoints As System.Nullable(Of System.Int64) _
        ) As SqlClient.SqlParameter
        Dim spReturn As New SqlClient.SqlParameter

        spReturn.ParameterName = "@fldCustomerPoints"
        ' Points use BigInt to match the Int64 argument.
        spReturn.SqlDbType = SqlDbType.BigInt

        ' An empty Nullable becomes DBNull.Value; a value such as 1500 is bound as a BigInt.
        If Not lngfldCustomerPoints.HasValue Then
            spReturn.Value = DBNull.Value
        Else
            spReturn.Value = lngfldCustomerPoints
        End If

        Return spReturn
    End Function

#End Region

    ' Summary:
    '     Represents the strongly named DataTable class.
    Partial Public Class clsDtCUSTOMER
        Inherits TypedTableBase(Of clsDrCUSTOMER)


        ''' <summary>
        ''' The constructor names the table "CUSTOMER" and runs InitClass between BeginInit and
        ''' EndInit, so the setup work is applied together when EndInit runs.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' The table name is set before InitClass runs, and each new instance, including the
            ' one LookupDataTableFromTable creates, carries it.
            Me.TableName = "CUSTOMER"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub


    End Class

End Class
