Partial Public NotInheritable Class clsDbDISCOUNTREASON

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Fills the entry-supplied DataSet object with the records from underlying table
    '   matching the where-clauses expressed therein, using the also entry-supplied
    '   SqlConnection and SqlTransaction objects, and SqlParameter list.
    '</summary>
    '<param name="dsDataSet">The DataSet object to fill</param>
    '<param name="scConnection">The SqlConnection object to use to perform the action</param>
    '<param name="aspParams">Variable length list of SqlParameters, each of which must have
    '   a corresponding member in this class</param>
    ' --------------------------------------------------------------------------------
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal stTransaction As SqlClient.SqlTransaction, _
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clsTracer As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWheres As New Generic.List(Of String)

                ' Rows go into the DataSet's "DISCOUNTREASON" table and are added to whatever it
                ' already holds.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] FROM [DISCOUNTREASON]"

                ' A SqlParameter can be held by only one command's parameter collection, and
                ' AddRange below attaches each of these. Reusing the same objects in a second call
                ' throws an ArgumentException, so pass fresh ones, such as those from the Param
                ' helpers.
                For Each aspParam In aspParams
                    ' Each parameter name also names the column: "@fldDiscountResonActive" becomes
                    ' "[fldDiscountResonActive] = @fldDiscountResonActive". A name that is not a
                    ' column of DISCOUNTREASON fails only when the query runs.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                            aspParam.ParameterName)
                    End If

                    If TypeOf aspParam.Value Is String Then
                        ' Any String value is compared with LIKE, not "=", so % and _ in the value
                        ' act as wildcards. This applies to values from
                        ' ParamfldDiscountResonDescription too, not only to the Like helper.
                        astrWheres.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWheres.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' With no parameters no WHERE clause is added, and every row of the table is
                ' loaded.
                If astrWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")
                End If

                ' Create the Command object with which we will retrieve the data
                Using sccCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Five seconds, against the ADO.NET default of 30. A slower query raises a
                    ' SqlException, which is wrapped below like any other failure.
                    sccCommand.CommandTimeout = 5

                    ' Add the parameters
                    sccCommand.Parameters.AddRange(aspParams)

                    ' Create the DataAdapter that will pull back the desired records
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(sccCommand)

                        ' Fill the table
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")

                    End Using
                End Using


            Catch ex As System.Threading.ThreadAbortException
                clsTracer.Exception(ex)
                ' ThreadAbortException is rethrown unchanged rather than wrapped, so callers still
                ' see the abort under its own type. The runtime re-raises it at the end of the
                ' catch block in any case.
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                ' Every other failure, including a timeout or a bad column name, reaches callers
                ' as an ApplicationException with the original as InnerException.
                Throw New ApplicationException("clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Fills the entry-supplied DataSet object with the records from underlying table
    '   matching the where-clauses expressed therein, using the also entry-supplied
    '   SqlConnection and SqlTransaction objects, and SqlParameter list.
    '</summary>
    '<param name="dsDataSet">The DataSet object to fill</param>
    '<param name="scConnection">The SqlConnection object to use to perform the action</param>
    '<param name="aspParams">Variable length list of SqlParameters, each of which must have
    '   a corresponding member in this class</param>
    ' --------------------------------------------------------------------------------
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, _
                            ByVal strOrderBy As String, _
                            ByVal scConnection As SqlClient.SqlConnection, _
                             ByVal stTransaction As SqlClient.SqlTransaction, _
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using clsTracer As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWheres As New Generic.List(Of String)

                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] FROM [DISCOUNTREASON]"

                ' Same where-clause rules as FillLike: String values use LIKE, other values use
                ' "=", and each name after '@' must be a column.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                            aspParam.ParameterName)
                    End If

                    If TypeOf aspParam.Value Is String Then
                        astrWheres.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWheres.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' With no parameters only the ORDER BY is added, and every row is loaded in that
                ' order.
                If astrWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")
                End If

                strSQL &= " ORDER BY " & strOrderBy

                ' Create the Command object with which we will retrieve the data
                Using sccCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Five-second limit, as in FillLike.
                    sccCommand.CommandTimeout = 5

                    ' Add the parameters
                    sccCommand.Parameters.AddRange(aspParams)

                    ' Create the DataAdapter that will pull back the desired records
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(sccCommand)

                        ' Fill the table
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")

                    End Using
                End Using


            Catch ex As System.Threading.ThreadAbortException
                clsTracer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Fills the entry-supplied DataSet object with the record from underlying table
    '   matching the entry-supplied primary key, using the also entry-supplied
    '   SqlConnection and SqlTransaction objects.
    '</summary>
    '<param name="dsDataSet">The DataSet object to fill</param>
    '<param name="scConnection">The SqlConnection object to use to perform the action</param>
    '<param name="stTransaction">The SqlTransaction object to use to perform the action</param>
    ' --------------------------------------------------------------------------------
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal stTransaction As SqlClient.SqlTransaction, _
                            ByVal lngfldDiscountResonID As Long)

        Using clsTracer As New TraceObject
            Try
                Dim strSQL As String

                ' The adapter opens the connection if it is closed and closes it again afterwards;
                ' an open connection is left open. Rows already in the DataSet table stay there.
                ' Without a primary key on that table, repeated calls add duplicate rows instead
                ' of refreshing them.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"

                ' Create the Command object with which we will retrieve the data
                Using sccCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' An ID with no matching row adds nothing and raises no error.
                    sccCommand.CommandTimeout = 5

                    ' Add the parameters
                    sccCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    ' Create the DataAdapter that will pull back the desired records
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(sccCommand)

                        ' Fill the table
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTracer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Deletes from the underlying table using arguments passed in as the primary key.
    '   Uses a connection scoped to this procedure only.
    '</summary>
    ' --------------------------------------------------------------------------------
    Friend Shared Sub Delete(ByVal lngfldDiscountResonID As Long)

        ' This overload opens its own connection from g_strConnectionString. It never joins a
        ' caller's transaction, and the delete is committed as soon as it executes.
        Using clsTracer As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"

                ' Create the connection object
                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the connection
                    scnConnection.Open()

                    ' Create the Command object through which we will make the changes
                    Using scmCommand As New SqlClient.SqlCommand(strSQL, scnConnection)

                        ' Five-second limit; a timeout surfaces as the wrapped
                        ' ApplicationException below.
                        scmCommand.CommandTimeout = 5

                        ' Add the parameters
                        scmCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                        ' Execute the query
                        scmCommand.ExecuteNonQuery()

                    End Using

                    scnConnection.Close()

                End Using


            Catch ex As System.Threading.ThreadAbortException
                clsTracer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Delete: Error deleting data from table ""DISCOUNTREASON"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Deletes from the underlying table using arguments passed in as where-clauses.
    '   Uses a connection scoped to this procedure only.
    '</summary>
    '<param name="aspParams">Variable length list of SqlParameters, each of which must have
    '   a corresponding member in this class</param>
    ' --------------------------------------------------------------------------------
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Every parameter must name a column, as in the Fill methods.
        Using clsTracer As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWheres As New Generic.List(Of String)

                strSQL = "DELETE FROM [DISCOUNTREASON]"

                ' Create the connection object
                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the connection
                    scnConnection.Open()

                    ' Build the "WHERE" portion of the DELETE statement
                    For Each aspParam In aspParams
                        If Not aspParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                                aspParam.ParameterName)
                        End If

                        ' Unlike the Fill methods, every value here is compared with "=" whatever
                        ' its type. A string is matched exactly, and its % or _ characters are
                        ' taken literally.
                        astrWheres.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    Next
                    ' With no parameters this block is skipped and the DELETE has no WHERE clause,
                    ' so every row in the table is removed.
                    If astrWheres.Count > 0 Then
                        strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")
                    End If

                    ' Create the Command object through which we will make the changes
                    Using scmCommand As New SqlClient.SqlCommand(strSQL, scnConnection)

                        scmCommand.CommandTimeout = 5

                        ' Add the parameters
                        scmCommand.Parameters.AddRange(aspParams)

                        ' Execute the query
                        scmCommand.ExecuteNonQuery()

                    End Using

                    scnConnection.Close()

                End Using


            Catch ex As System.Threading.ThreadAbortException
                clsTracer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Delete: Error deleting data from table ""DISCOUNTREASON"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Deletes from the underlying table using arguments passed in as the primary key.
    '   Uses the entry-supplied SqlConnection object only and has no knowledge of any
    '   pending transactions.
    '</summary>
    '<param name="scConnection">The SqlConnection object to use to perform the action</param>
    ' --------------------------------------------------------------------------------
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal lngfldDiscountResonID As Long)

        ' scConnection must already be open, because ExecuteNonQuery does not open it. If a
        ' transaction is pending on this connection, the command has none set and fails with
        ' InvalidOperationException; use the transaction overload in that case.
        Using clsTracer As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"

                ' Create the Command object through which we will make the changes
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    scmCommand.CommandTimeout = 5

                    ' Add the parameters
                    scmCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    ' Execute the query
                    scmCommand.ExecuteNonQuery()

                End Using


            Catch ex As System.Threading.ThreadAbortException
                clsTracer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Delete: Error deleting data from table ""DISCOUNTREASON"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Deletes from the underlying table using arguments passed in as where-clauses.
    '   Uses the entry-supplied SqlConnection object only and has no knowledge of any
    '   pending transactions.
    '</summary>
    '<param name="scConnection">The SqlConnection object to use to perform the action</param>
    '<param name="aspParams">Variable length list of SqlParameters, each of which must have
    '   a corresponding member in this class</param>
    ' --------------------------------------------------------------------------------
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' Same open-connection and no-pending-transaction rules as the key-based overload above.
        Using clsTracer As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWheres As New Generic.List(Of String)

                strSQL = "DELETE FROM [DISCOUNTREASON]"

                ' Build the "WHERE" portion of the DELETE statement
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                            aspParam.ParameterName)
                    End If

                    ' Every value is compared with "=", so strings match exactly.
                    astrWheres.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                ' With no parameters the DELETE has no WHERE clause and removes every row in the
                ' table.
                If astrWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")
                End If

                ' Create the Command object through which we will make the changes
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    scmCommand.CommandTimeout = 5

                    ' Add the parameters
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Execute the query
                    scmCommand.ExecuteNonQuery()

                End Using


            Catch ex As System.Threading.ThreadAbortException
                clsTracer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Delete: Error deleting data from table ""DISCOUNTREASON"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Deletes from the underlying table using arguments passed in as the primary key.
    '   Uses the entry-supplied SqlConnection and SqlTransaction objects.
    '</summary>
    '<param name="scConnection">The SqlConnection object to use to perform the action</param>
    '<param name="stTransaction">The SqlTransaction object to use to perform the action</param>
    ' --------------------------------------------------------------------------------
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal stTransaction As SqlClient.SqlTransaction, _
                                ByVal lngfldDiscountResonID As Long)

        ' stTransaction must belong to scConnection. The delete becomes permanent only when the
        ' caller commits and is undone by a rollback.
        Using clsTracer As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"

                ' Create the Command object through which we will make the changes
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 5

                    ' Add the parameters
                    scmCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    ' Execute the query
                    scmCommand.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTracer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Delete: Error deleting data from table ""DISCOUNTREASON"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Deletes from the underlying table using arguments passed in as where-clauses.
    '   Uses the entry-supplied SqlConnection and SqlTransaction objects.
    '</summary>
    '<param name="scConnection">The SqlConnection object to use to perform the action</param>
    '<param name="stTransaction">The SqlTransaction object to use to perform the action</param>
    '<param name="aspParams">Variable length list of SqlParameters, each of which must have
    '   a corresponding member in this class</param>
    ' --------------------------------------------------------------------------------
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal stTransaction As SqlClient.SqlTransaction, _
                                ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' stTransaction must belong to scConnection; the change is kept or undone with that
        ' transaction.
        Using clsTracer As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWheres As New Generic.List(Of String)

                strSQL = "DELETE FROM [DISCOUNTREASON]"

                ' Build the "WHERE" portion of the DELETE statement
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                            aspParam.ParameterName)
                    End If

                    astrWheres.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                ' With no parameters the DELETE has no WHERE clause and removes every row visible
                ' to the transaction.
                If astrWheres.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWheres.ToArray(), " AND ")
                End If

                ' Create the Command object through which we will make the changes
                Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 5

                    ' Add the parameters
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Execute the query
                    scmCommand.ExecuteNonQuery()

                End Using


            Catch ex As System.Threading.ThreadAbortException
                clsTracer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Delete: Error deleting data from table ""DISCOUNTREASON"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Finds where-clause matching records in the supplied datatable and returns
    '   a datarow with the first matching record.
    '</summary>
    '<returns>A datarow with the first where-clause matching record</returns>
    '<param name="dtTable">A clsDtDISCOUNTREASON object</param>
    '<param name="aspParams">Variable length list of SqlParameters, each of which must have
    '   a corresponding member in this class</param>
    ' --------------------------------------------------------------------------------
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtDISCOUNTREASON, _
                                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrDISCOUNTREASON

        ' Builds a DataTable.Select filter expression, not SQL. Values are written into the text,
        ' column names carry no brackets, and nothing is sent to the database.
        Using clsTracer As New TraceObject
            Dim aspParam As SqlClient.SqlParameter
            Dim astrWheres As New Generic.List(Of String)
            Dim adrSelectedRows() As clsDrDISCOUNTREASON

            Try
                ' String is tested before IsNumeric so a value such as "007" is matched as quoted
                ' text with its zeros kept. Boolean is also tested first because IsNumeric accepts
                ' Boolean values.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                            aspParam.ParameterName)
                    End If

                    ' The built-in functions State.ToString and Int.ToString will lose
                    ' decimal points and leading zeros, so we have to be overly cautious here
                    If TypeOf (aspParam.Value) Is String Then
                        ' Example: O'Brien is written as 'O''Brien'.
                        astrWheres.Add(aspParam.ParameterName.Substring(1) & " = '" & _
                                    CStr(aspParam.Value).Replace("'", "''") & "'") ' Because a single apostrophe will break SQL
                    ElseIf TypeOf (aspParam.Value) Is Boolean Then
                        ' CStr(True) gives "True", which the filter parser reads as a boolean
                        ' literal.
                        astrWheres.Add(aspParam.ParameterName.Substring(1) & " = " & _
                                    CStr(CBool(aspParam.Value)))
                    ElseIf TypeOf (aspParam.Value) Is Date Then
                        astrWheres.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
                                    aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                    ElseIf IsNumeric(aspParam.Value) Then
                        ' Invariant formatting writes 2.5 as "2.5" in every culture, so a comma
                        ' decimal separator never reaches the filter.
                        astrWheres.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, _
                                    aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                    ElseIf TypeOf (aspParam.Value) Is Guid Then
                        ' A Guid is compared as its hyphenated text in quotes.
                        astrWheres.Add(aspParam.ParameterName.Substring(1) & " = '" & _
                                    aspParam.Value.ToString & "'")
                    Else
                        ' Any other type, DBNull included, is rejected instead of being written
                        ' into the filter.
                        Throw New ApplicationException("Cannot select by data type '" & _
                                            aspParam.Value.GetType.ToString & "' on field [" & _
                                            aspParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Select one matching record
                adrSelectedRows = DirectCast(dtTable.Select(String.Join(" AND ", astrWheres.ToArray())), clsDrDISCOUNTREASON())

                ' DirectCast succeeds only if Select returns an array created as
                ' clsDrDISCOUNTREASON(). With no parameters the filter is an empty string, Select
                ' returns every row, and the table's first row comes back.
                If adrSelectedRows Is Nothing OrElse adrSelectedRows.Length = 0 Then
                    ' No match returns Nothing, so callers must check before use.
                    Return Nothing
                End If
                ' With several matches only the first in Select's order is returned.
                Return adrSelectedRows(0)

            Catch ex As System.Threading.ThreadAbortException
                ' The abort is rethrown without being traced, unlike in the Fill and Delete
                ' methods.
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.LookupDataRowFromTable: Error filtering data in table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Finds where-clause matching records in the supplied datatable and returns
    '   a datatable with all the matching records.
    '</summary>
    '<returns>A datatable containing all the matching records</returns>
    '<param name="dtTable">A clsDtDISCOUNTREASON object</param>
    '<param name="aspParams">Variable length list of SqlParameters, each of which must have
    '   a corresponding member in this class</param>
    ' --------------------------------------------------------------------------------
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtDISCOUNTREASON, _
                                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDISCOUNTREASON

        Using clsTracer As New TraceObject
            Dim adtReturnTable As clsDtDISCOUNTREASON

            Dim aspParam As SqlClient.SqlParameter
            Dim astrWheres As New Generic.List(Of String)
            Dim adrSelectedRows() As clsDrDISCOUNTREASON
            Dim drSourceRow As clsDrDISCOUNTREASON
            Try
                ' The result is a separate table. Rows are copied into it, so edits to the result
                ' never reach dtTable.
                adtReturnTable = New clsDtDISCOUNTREASON
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                                            aspParam.ParameterName)
                    End If

                    ' The built-in functions State.ToString and Int.ToString will lose
                    ' decimal points and leading zeros, so we have to be overly cautious here
                    If TypeOf (aspParam.Value) Is String Then
                        astrWheres.Add(aspParam.ParameterName.Substring(1) & " = '" & _
                                    CStr(aspParam.Value).Replace("'", "''") & "'") ' Because a single apostrophe will break SQL
                    ElseIf TypeOf (aspParam.Value) Is Boolean Then
                        astrWheres.Add(aspParam.ParameterName.Substring(1) & " = " & _
                                    CStr(CBool(aspParam.Value)))
                    ElseIf TypeOf (aspParam.Value) Is Date Then
                        astrWheres.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
                                    aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                    ElseIf IsNumeric(aspParam.Value) Then
                        astrWheres.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, _
                                    aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
                    ElseIf TypeOf (aspParam.Value) Is Guid Then
                        astrWheres.Add(aspParam.ParameterName.Substring(1) & " = '" & _
                                    aspParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & _
                                            aspParam.Value.GetType.ToString & "' on field [" & _
                                            aspParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Select our matching records
                adrSelectedRows = DirectCast(dtTable.Select(String.Join(" AND ", astrWheres.ToArray())), clsDrDISCOUNTREASON())
                ' With no parameters every row of dtTable is copied.
                If Not (adrSelectedRows Is Nothing) Then
                    For Each drSourceRow In adrSelectedRows
                        ' ImportRow keeps each row's current and original values and its RowState,
                        ' so a Modified source row is still Modified in the copy.
                        adtReturnTable.ImportRow(CType(drSourceRow, DataRow))
                    Next
                End If

            Catch ex As System.Threading.ThreadAbortException
                Throw

            Catch ex As Exception
                clsTracer.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.LookupDataTableFromTable: Error filtering data in table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
            ' Reached only when nothing was thrown. No match gives an empty table, never Nothing.
            Return adtReturnTable
        End Using

    End Function

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Creates a SqlParameter object given the supplied lngfldDiscountResonID.
    '</summary>
    '<param name="lngfldDiscountResonID">System.Int64 italic value to create the parameter with</param>
    '<returns>A SqlParameter object</returns>
    ' --------------------------------------------------------------------------------
    Friend Shared Function ParamfldDiscountResonID(ByVal lngfldDiscountResonID As Long) As SqlClient.SqlParameter
        ' BigInt is the SQL type for a 64-bit Long.
        Return New SqlClient.SqlParameter() With {.ParameterName = "@fldDiscountResonID", .SqlDbType = SqlDbType.BigInt, .Value = CType(lngfldDiscountResonID, Long)}
    End Function

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Creates a SqlParameter object given the supplied strfldDiscountResonDescription.
    '</summary>
    '<param name="strfldDiscountResonDescription">System.String italic value to create the parameter with</param>
    '<returns>A SqlParameter object</returns>
    ' --------------------------------------------------------------------------------
    Friend Shared Function ParamfldDiscountResonDescription(ByVal strfldDiscountResonDescription As String) As SqlClient.SqlParameter
        ' No Size is set, so ADO.NET sizes the VarChar from the value. Passed to FillLike, this
        ' String is still compared with LIKE.
        Return New SqlClient.SqlParameter() With {.ParameterName = "@fldDiscountResonDescription", .SqlDbType = SqlDbType.VarChar, .Value = CType(strfldDiscountResonDescription, String)}
    End Function

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Creates a Like SqlParameter object given the supplied strfldDiscountResonDescription.
    '</summary>
    '<param name="strfldDiscountResonDescription">System.String italic value to create the parameter with</param>
    '<returns>A SqlParameter object</returns>
    ' --------------------------------------------------------------------------------
    Friend Shared Function LikeParamfldDiscountResonDescription(ByVal strfldDiscountResonDescription As String) As SqlClient.SqlParameter
        ' Example: "10% off" becomes "%10[%] off%", which matches any description containing that
        ' text, with the percent sign taken literally. A Nothing argument throws from Replace
        ' before any query is built.
        Return New SqlClient.SqlParameter() With {.ParameterName = "@fldDiscountResonDescription", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldDiscountResonDescription.Replace("%", "[%]") & "%"}
    End Function

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Creates a SqlParameter object given the supplied blnfldDiscountResonActive.
    '</summary>
    '<param name="blnfldDiscountResonActive">System.Boolean italic value to create the parameter with</param>
    '<returns>A SqlParameter object</returns>
    ' --------------------------------------------------------------------------------
    Friend Shared Function ParamfldDiscountResonActive(ByVal blnfldDiscountResonActive As Boolean) As SqlClient.SqlParameter
        ' Bit stores True as 1 and False as 0.
        Return New SqlClient.SqlParameter() With {.ParameterName = "@fldDiscountResonActive", .SqlDbType = SqlDbType.Bit, .Value = CType(blnfldDiscountResonActive, Boolean)}
    End Function

    ' --------------------------------------------------------------------------------
    '<summary>
    '   Strongly-typed collection of DISCOUNTREASON data rows
    '</summary>
    ' --------------------------------------------------------------------------------
    Partial Public Class clsDtDISCOUNTREASON
        Inherits TypedTableBase(Of clsDrDISCOUNTREASON)

        ' --------------------------------------------------------------------------------
        '<summary>
        '   Constructs a new DataTable with name "DISCOUNTREASON".
        '</summary>
        ' --------------------------------------------------------------------------------
        Public Sub New()
            MyBase.New()
            ' This matches the table name the Fill methods pass to the adapter, so a DataSet
            ' holding this table receives their rows in it.
            Me.TableName = "DISCOUNTREASON"
            ' BeginInit and EndInit bracket the schema setup so constraints and expressions are
            ' checked once, at EndInit.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ' --------------------------------------------------------------------------------
        '<summary>
        '   Copies an existing schema from a compatible datatable.
        '</summary>
        ' --------------------------------------------------------------------------------
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            ' Only settings are copied here, not columns or rows. table must belong to a DataSet,
            ' because table.DataSet is read below without a check.
            Me.TableName = table.TableName
            ' A setting equal to the DataSet's is left unset, so this table keeps following its
            ' DataSet's value.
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

        ' --------------------------------------------------------------------------------
        '<summary>
        '   Creates a new instance of a datatable of type clsDtDISCOUNTREASON
        '   given the supplied serialization information and context.
        '</summary>
        ' --------------------------------------------------------------------------------
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The base constructor restores the schema and rows from info, so the schema is not
            ' built again here.
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ' --------------------------------------------------------------------------------
        '<summary>
        '   Column for field [fldDiscountResonID]
        '</summary>
        ' --------------------------------------------------------------------------------
        Public ReadOnly Property fldDiscountResonIDColumn() As DataColumn
            Get
                Return Me.m_dcfldDiscountResonID
            End Get
        End Property

        ' --------------------------------------------------------------------------------
        '<summary>
        '   Column for field [fldDiscountResonDescription]
        '</summary>
        ' --------------------------------------------------------------------------------
        Public ReadOnly Property fldDiscountResonDescriptionColumn() As DataColumn
            Get
                Return Me.m_dcfldDiscountResonDescription
            End Get
        End Property

        ' --------------------------------------------------------------------------------
        '<summary>
        '   Column for field [fldDiscountResonActive]
        '</summary>
        ' --------------------------------------------------------------------------------
        Public ReadOnly Property fldDiscountResonActiveColumn() As DataColumn
            Get
                Return Me.m_dcfldDiscountResonActive
            End Get
        End Property

        ' --------------------------------------------------------------------------------
        '<summary>
        '   Total number of rows in this table
        '</summary>
        ' --------------------------------------------------------------------------------
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ' --------------------------------------------------------------------------------
        '<summary>
        '   Accesses the row at the specified index.
        '</summary>
        ' --------------------------------------------------------------------------------
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrDISCOUNTREASON
            Get
                ' A row that is not a clsDrDISCOUNTREASON throws InvalidCastException. An index
                ' outside 0 to Count - 1 throws as well.
                Return CType(Me.Rows(index), clsDrDISCOUNTREASON)
            End Get
        End Property

        ' --------------------------------------------------------------------------------
        '<summary>
        '   Occurs whenever data in a row is changing
        '</summary>
        ' --------------------------------------------------------------------------------

    End Class

End Class
