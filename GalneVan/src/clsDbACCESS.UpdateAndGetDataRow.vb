' Reads and updates rows of the ACCESS table, which has the columns fldAccessID,
' fldAccessDescription and fldAccessActive, through the typed row and table classes clsDrACCESS
' and clsDtACCESS. The Update overloads run on a connection the caller supplies, which must
' already be open, and the transaction overloads also enlist the command in a caller-owned
' SqlTransaction. The read methods open their own connection from g_strConnectionString. Several
' overloads build their WHERE or SET clause from SqlParameter names, so each name must be "@"
' followed by the exact column name. Every method uses a 5-second command timeout, passes a caught
' error to its TraceObject, and wraps it in an ApplicationException that names the method.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbACCESS

    '----------------------------------------------------------------------
    Friend Shared Sub Update(scConnection As SqlConnection, _
                             lngfldAccessID As Int64, _
                             strfldAccessDescription As String, _
                             blnfldAccessActive As Nullable(Of Boolean))

        ' Scoping the trace object around the whole body means it is disposed on every exit path,
        ' including the rethrows below.
        Using ptMethod As New TraceObject()

            Try
                Dim strSQL As String

                ' The SET list is fixed to both non-key columns, so this overload always
                ' overwrites both of them; only fldAccessID selects the row.
                strSQL = "UPDATE [ACCESS] SET " & _
                         "[fldAccessDescription] = @fldAccessDescription, " & _
                         "[fldAccessActive] = @fldAccessActive " & _
                         "WHERE [fldAccessID] = @fldAccessID"

                ' The connection is the caller's and is not opened here; ExecuteNonQuery fails if
                ' it is closed.
                Using cmd As New SqlCommand(strSQL, scConnection)
                    ' Five seconds; a statement that runs longer raises a SqlException, which the
                    ' general handler below wraps.
                    cmd.CommandTimeout = 5

                    ' Override the ID field.
                    cmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID

                    ' Set fields to be updated.
                    cmd.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                    ' SqlClient treats a parameter whose Value is Nothing as not supplied, so a
                    ' missing value has to be sent as DBNull.Value to store NULL. For example,
                    ' Nothing writes NULL to fldAccessActive, and True writes 1.
                    If blnfldAccessActive Is Nothing Then
                        cmd.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If

                    ' The affected-row count is discarded, so an ID that matches no row completes
                    ' without error and changes nothing.
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ' Caught separately so that a thread abort is traced and then rethrown unchanged,
                ' instead of being wrapped by the general handler below.
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                ' The original exception is kept as InnerException. For example, a timeout
                ' surfaces as "clsDbACCESS.Update: Error updating record in table "ACCESS": "
                ' followed by the SqlException message.
                Throw New ApplicationException(String.Format("clsDbACCESS.Update: Error updating record in table ""ACCESS"": {0}", ex.Message), ex)
            End Try
        End Using

    End Sub
    '----------------------------------------------------------------------
    Friend Shared Sub Update(scConnection As SqlConnection, _
                             drRow As clsDrACCESS)

        Using ptMethod As New TraceObject()

            Try
                Dim strSQL As String

                strSQL = "UPDATE [ACCESS] SET " & _
                         "[fldAccessDescription] = @fldAccessDescription, " & _
                         "[fldAccessActive] = @fldAccessActive " & _
                         "WHERE [fldAccessID] = @fldAccessID"

                ' Every value, including the key, is read from the row by its field-name constant,
                ' so the row's current fldAccessID picks the record. A DBNull held in the row is
                ' passed through as NULL.
                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 5

                    ' Get ID field value.
                    cmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)

                    ' Get fields to be updated.
                    cmd.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    ' No Nothing check is needed here, because the row's indexer returns
                    ' DBNull.Value for an empty field, and that is already a valid parameter
                    ' value.
                    cmd.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)

                    cmd.ExecuteNonQuery()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.Update: Error updating record in table ""ACCESS"": {0}", ex.Message), ex)
            End Try
        End Using

    End Sub
    '----------------------------------------------------------------------
    Friend Shared Sub Update(scConnection As SqlConnection, _
                             lngfldAccessID As Int64, _
                             ParamArray aspParams() As SqlParameter)

        Using ptMethod As New TraceObject()

            Dim strSQL As String
            Dim asUpdates As New List(Of String)

            Try
                ' Each caller parameter becomes one "[column] = @column" assignment, with the
                ' column name taken from the parameter name. A name without a leading "@" throws
                ' inside the Try, so it reaches the caller wrapped in the general "Error updating
                ' record" message.
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' TrimStart removes only the leading "@". For example, "@fldAccessActive"
                    ' produces "[fldAccessActive] = @fldAccessActive".
                    asUpdates.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next

                ' With parameters "@fldAccessDescription" and "@fldAccessActive", the text becomes
                ' "UPDATE [ACCESS] SET [fldAccessDescription] = @fldAccessDescription,
                ' [fldAccessActive] = @fldAccessActive WHERE [fldAccessID] = @fldAccessID".
                ' Columns that are not passed keep their stored values.
                strSQL = "UPDATE [ACCESS] SET " & _
                         String.Join(", ", asUpdates.ToArray()) & _
                         " WHERE [fldAccessID] = @fldAccessID"

                ' The key parameter is added separately from the caller's list. A caller who also
                ' passes "@fldAccessID" creates a duplicate parameter name, and the server rejects
                ' the statement.
                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 5

                    ' Override the ID field.
                    cmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID

                    ' Set fields to be updated.
                    cmd.Parameters.AddRange(aspParams)

                    ' The caller's SqlParameter objects now belong to this command's collection,
                    ' so SqlClient rejects adding the same instances to another command
                    ' afterwards.
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.Update: Error updating record in table ""ACCESS"": {0}", ex.Message), ex)
            End Try
        End Using

    End Sub
    '----------------------------------------------------------------------
    Friend Shared Sub Update(scConnection As SqlConnection, _
                             stTransaction As SqlTransaction, _
                             lngfldAccessID As Int64, _
                             strfldAccessDescription As String, _
                             blnfldAccessActive As Nullable(Of Boolean))

        Using ptMethod As New TraceObject()

            Try
                Dim strSQL As String

                strSQL = "UPDATE [ACCESS] SET " & _
                         "[fldAccessDescription] = @fldAccessDescription, " & _
                         "[fldAccessActive] = @fldAccessActive " & _
                         "WHERE [fldAccessID] = @fldAccessID"

                ' Enlisting the command in stTransaction requires scConnection to be the
                ' connection that owns the transaction. Committing or rolling back is left to the
                ' caller.
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 5

                    ' Override the ID field.
                    cmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID

                    ' Set fields to be updated.
                    cmd.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                    ' Maps Nothing to NULL for the same reason as the non-transaction overload.
                    If blnfldAccessActive Is Nothing Then
                        cmd.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If

                    cmd.ExecuteNonQuery()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.Update: Error updating record in table ""ACCESS"": {0}", ex.Message), ex)
            End Try
        End Using

    End Sub
    '----------------------------------------------------------------------
    Friend Shared Sub Update(scConnection As SqlConnection, _
                             stTransaction As SqlTransaction, _
                             drRow As clsDrACCESS)

        Using ptMethod As New TraceObject()

            Try
                Dim strSQL As String

                strSQL = "UPDATE [ACCESS] SET " & _
                         "[fldAccessDescription] = @fldAccessDescription, " & _
                         "[fldAccessActive] = @fldAccessActive " & _
                         "WHERE [fldAccessID] = @fldAccessID"

                ' Same row-driven update as the overload without a transaction, but it runs inside
                ' the caller's transaction and becomes permanent only on commit.
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 5

                    ' Get ID field value.
                    cmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)

                    ' Get fields to be updated.
                    cmd.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    cmd.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)

                    cmd.ExecuteNonQuery()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.Update: Error updating record in table ""ACCESS"": {0}", ex.Message), ex)
            End Try
        End Using

    End Sub
    '----------------------------------------------------------------------
    Friend Shared Sub Update(scConnection As SqlConnection, _
                             stTransaction As SqlTransaction, _
                             lngfldAccessID As Int64, _
                             ParamArray aspParams() As SqlParameter)

        Using ptMethod As New TraceObject()

            Dim strSQL As String
            Dim asUpdates As New List(Of String)

            Try
                ' Builds the SET list exactly as the non-transaction ParamArray overload does, so
                ' the same naming rule applies: "@" plus the exact column name.
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    asUpdates.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next

                strSQL = "UPDATE [ACCESS] SET " & _
                         String.Join(", ", asUpdates.ToArray()) & _
                         " WHERE [fldAccessID] = @fldAccessID"

                ' The key is still bound from lngfldAccessID, and the caller's parameters supply
                ' only the SET values.
                Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 5

                    ' Override the ID field.
                    cmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID

                    ' Set fields to be updated.
                    cmd.Parameters.AddRange(aspParams)

                    cmd.ExecuteNonQuery()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.Update: Error updating record in table ""ACCESS"": {0}", ex.Message), ex)
            End Try
        End Using

    End Sub
    '----------------------------------------------------------------------
    ''' <summary> Return single row from table. </summary>
    Friend Shared Function GetDataRow() As clsDrACCESS
        Using ptMethod As New TraceObject()
            ' Stays Nothing unless the query returns at least one row, so callers must check for
            ' Nothing.
            Dim drRow As clsDrACCESS = Nothing

            Try
                Dim strSQL As String

                ' There is no WHERE or ORDER BY, so this overload reads the whole table and keeps
                ' only the row that SQL Server happens to return first.
                strSQL = "SELECT " & _
                         "[fldAccessID], " & _
                         "[fldAccessDescription], " & _
                         "[fldAccessActive] " & _
                         "FROM [ACCESS]"

                ' Each read method opens and disposes its own connection. It therefore never sees
                ' a caller's open transaction or any uncommitted changes made in one.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 5

                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtACCESS()
                                ' Fill adds one typed row to the clsDtACCESS table for each result
                                ' row.
                                da.Fill(dt)

                                ' If several rows match, only the first is returned and the rest
                                ' are discarded.
                                If dt.Rows.Count > 0 Then drRow = dt.Rows(0)
                            End Using
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.GetDataRow: Error retrieving data from table ""ACCESS"": {0}", ex.Message), ex)
            End Try

            ' Returned after the Try, so this point is reached only when no exception was thrown;
            ' otherwise the wrapped exception propagates instead.
            Return drRow
        End Using

    End Function
    '----------------------------------------------------------------------
    ''' <summary> Return single row from table using supplied criteria. </summary>
    ''' <param name="aspParams">Search parameters.</param>
    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrACCESS
        Using ptMethod As New TraceObject()
            ' Nothing unless the criteria match at least one row.
            Dim drRow As clsDrACCESS = Nothing

            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim asCriteria As New List(Of String)

                strSQL = "SELECT " & _
                         "[fldAccessID], " & _
                         "[fldAccessDescription], " & _
                         "[fldAccessActive] " & _
                         "FROM [ACCESS]"

                ' Each parameter becomes an equality test on the column named by the parameter,
                ' and all the tests are ANDed together.
                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Trim strips "@" from both ends of the name. For example, "@fldAccessActive"
                    ' gives "[fldAccessActive] = @fldAccessActive".
                    asCriteria.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                ' The WHERE clause is added only when there is at least one parameter. A call with
                ' no parameters reads the whole table and behaves like the parameterless overload.
                ' For example, "@fldAccessID" and "@fldAccessActive" give "WHERE [fldAccessID] =
                ' @fldAccessID AND [fldAccessActive] = @fldAccessActive".
                If asCriteria.Count > 0 Then strSQL &= " WHERE " & Join(asCriteria.ToArray(), " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 5
                        ' The parameters are bound under the same names that the WHERE text uses,
                        ' so each value reaches the server as a parameter and is never placed in
                        ' the SQL text.
                        cmd.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtACCESS()
                                da.Fill(dt)

                                ' Several matches still return just the first row, in whatever
                                ' order the server produces them.
                                If dt.Rows.Count > 0 Then drRow = dt.Rows(0)
                            End Using
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.GetDataRow: Error retrieving data from table ""ACCESS"": {0}", ex.Message), ex)
            End Try

            Return drRow
        End Using

    End Function
    '----------------------------------------------------------------------
    ''' <summary> Return single row from table using supplied criteria. </summary>
    ''' <param name="aspParams">Search parameters (will use parameter type to determine whether to use equal or like operator).</param>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrACCESS
        Using ptMethod As New TraceObject()
            ' Nothing unless the criteria match at least one row.
            Dim drRow As clsDrACCESS = Nothing

            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim asCriteria As New List(Of String)

                strSQL = "SELECT " & _
                         "[fldAccessID], " & _
                         "[fldAccessDescription], " & _
                         "[fldAccessActive] " & _
                         "FROM [ACCESS]"

                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' The operator is chosen from the type of the parameter's runtime Value, not
                    ' from its SqlDbType. A String value produces LIKE, and any other value,
                    ' including Nothing or DBNull, produces "=".
                    If TypeOf sp.Value Is String Then
                        ' With LIKE, the caller's string carries its own wildcards. For example,
                        ' "@fldAccessDescription" set to "Adm%" matches any description that
                        ' starts with "Adm", and a value with no "%" or "_" matches like an
                        ' equality test.
                        asCriteria.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' For example, a Boolean True in "@fldAccessActive" gives
                        ' "[fldAccessActive] = @fldAccessActive".
                        asCriteria.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                ' The tests are joined with AND, so a row must pass every test. With no
                ' parameters, the WHERE clause is omitted.
                If asCriteria.Count > 0 Then strSQL &= " WHERE " & Join(asCriteria.ToArray(), " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 5
                        cmd.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtACCESS()
                                da.Fill(dt)

                                If dt.Rows.Count > 0 Then drRow = dt.Rows(0)
                            End Using
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.GetDataRow: Error retrieving data from table ""ACCESS"": {0}", ex.Message), ex)
            End Try

            Return drRow
        End Using

    End Function
    '----------------------------------------------------------------------
    ''' <summary> Return single row from table using unique identifier. </summary>
    Friend Shared Function GetDataRow( _
                ByVal lngfldAccessID As Int64) As clsDrACCESS
        ' Nothing when no row has this ID.
        Using ptMethod As New TraceObject()
            Dim drRow As clsDrACCESS = Nothing

            Try
                Dim strSQL As String

                ' The key value travels as the @fldAccessID parameter, so the ID is never
                ' formatted into the SQL text.
                strSQL = "SELECT " & _
                         "[fldAccessID], " & _
                         "[fldAccessDescription], " & _
                         "[fldAccessActive] " & _
                         "FROM [ACCESS]" & _
                         " WHERE [fldAccessID] = @fldAccessID"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 5
                        ' AddWithValue infers the parameter type from the Int64 argument, which
                        ' maps to SqlDbType.BigInt, the same type the Update overloads declare
                        ' explicitly.
                        cmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtACCESS()
                                da.Fill(dt)

                                ' A match on the key column yields at most one row in practice,
                                ' and any further rows would be ignored.
                                If dt.Rows.Count > 0 Then drRow = dt.Rows(0)
                            End Using
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.GetDataRow: Error retrieving data from table ""ACCESS"": {0}", ex.Message), ex)
            End Try

            Return drRow
        End Using

    End Function
    '----------------------------------------------------------------------
    ''' <summary> Return table of data. </summary>
    Friend Shared Function GetDataTable() As clsDtACCESS
        Using ptMethod As New TraceObject()
            ' Assigned only inside the Try. The Return is reached only when Fill succeeded, so the
            ' returned table is never Nothing.
            Dim dt As clsDtACCESS

            Try
                Dim strSQL As String

                strSQL = "SELECT " & _
                         "[fldAccessID], " & _
                         "[fldAccessDescription], " & _
                         "[fldAccessActive] " & _
                         "FROM [ACCESS]"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 5

                        Using da As New SqlDataAdapter(cmd)
                            ' The table is not disposed here, because ownership passes to the
                            ' caller, who receives every row of ACCESS. An empty table means no
                            ' rows, not an error.
                            dt = New clsDtACCESS()
                            da.Fill(dt)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": {0}", ex.Message), ex)
            End Try

            ' The returned table holds its rows in memory, and the connection is already closed.
            Return dt
        End Using

    End Function
    '----------------------------------------------------------------------
    ''' <summary> Return table of data sorted in specific order specified. </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtACCESS
        Using ptMethod As New TraceObject()
            Dim dt As clsDtACCESS

            Try
                Dim strSQL As String

                ' Only a comma-separated list of column names, each plain or bracketed, optionally
                ' dotted and followed by ASC or DESC, passes this check. For example,
                ' "[fldAccessDescription] DESC, fldAccessID" is accepted, while any other text, such
                ' as a semicolon, quote, dash, parenthesis or further word, throws before any SQL is
                ' built. strOrderBy is joined straight into the statement, so
                ' this check is all that limits it.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

                ' Sorting is done by the server. The ORDER BY text comes straight from strOrderBy
                ' after the check above.
                strSQL = "SELECT " & _
                         "[fldAccessID], " & _
                         "[fldAccessDescription], " & _
                         "[fldAccessActive] " & _
                         "FROM [ACCESS] ORDER BY " & strOrderBy

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    ' Same open, fill and close sequence as GetDataTable; only the statement text
                    ' differs.
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 5

                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtACCESS()
                            da.Fill(dt)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": {0}", ex.Message), ex)
            End Try

            Return dt
        End Using

    End Function
    '----------------------------------------------------------------------
    ''' <summary> Return table of data using supplied criteria. </summary>
    ''' <param name="aspParams">Search parameters.</param>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtACCESS
        Using ptMethod As New TraceObject()
            Dim dt As clsDtACCESS

            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim asCriteria As New List(Of String)

                strSQL = "SELECT " & _
                         "[fldAccessID], " & _
                         "[fldAccessDescription], " & _
                         "[fldAccessActive] " & _
                         "FROM [ACCESS]"

                ' Each parameter becomes an equality test on the column of the same name, and any
                ' name that lacks "@" throws before the connection is opened.
                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    asCriteria.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                ' For example, a single parameter "@fldAccessActive" set to True gives "SELECT ...
                ' FROM [ACCESS] WHERE [fldAccessActive] = @fldAccessActive", which returns every
                ' active row. With no parameters, the whole table is returned.
                If asCriteria.Count > 0 Then strSQL &= " WHERE " & Join(asCriteria.ToArray(), " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 5
                        ' The caller's parameters are attached to this command's collection and
                        ' remain attached after the command is disposed.
                        cmd.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtACCESS()
                            da.Fill(dt)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": {0}", ex.Message), ex)
            End Try

            ' The caller owns the returned table, which may have zero rows.
            Return dt
        End Using

    End Function
    '----------------------------------------------------------------------
    ''' <summary> Return table of data using supplied criteria sorted in specific order specified. </summary>
    ''' <param name="aspParams">Search parameters.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                            ParamArray aspParams() As SqlParameter) As clsDtACCESS
        Using ptMethod As New TraceObject()
            Dim dt As clsDtACCESS

            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim asCriteria As New List(Of String)

                strSQL = "SELECT " & _
                         "[fldAccessID], " & _
                         "[fldAccessDescription], " & _
                         "[fldAccessActive] " & _
                         "FROM [ACCESS]"

                ' Builds the WHERE clause in the same way as the unsorted GetDataTable criteria
                ' overload.
                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    asCriteria.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If asCriteria.Count > 0 Then strSQL &= " WHERE " & Join(asCriteria.ToArray(), " AND ")
                ' The same check as the single-argument sort overload. It runs after the criteria
                ' loop, so a bad parameter name is reported before a bad sort string.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                ' ORDER BY is appended after the WHERE clause, as SQL requires. For example,
                ' "fldAccessDescription DESC" with "@fldAccessActive" gives "... WHERE
                ' [fldAccessActive] = @fldAccessActive ORDER BY fldAccessDescription DESC".
                strSQL &= " ORDER BY " & strOrderBy

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 5
                        cmd.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtACCESS()
                            da.Fill(dt)
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ptMethod.Exception(ex1)
                Throw
            Catch ex As Exception
                ptMethod.Exception(ex)
                Throw New ApplicationException(String.Format("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": {0}", ex.Message), ex)
            End Try

            Return dt
        End Using

    End Function
    '----------------------------------------------------------------------
End Class  'clsDbACCESS
