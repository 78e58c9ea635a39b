' Reads rows of the SaleProductRefunds table into the typed DataTable, DataSet and DataRow
' classes, with every query selecting the same four columns. Each method builds a SELECT text,
' binds its values as SqlParameters on a command over the caller's SqlConnection, and lets a
' SqlDataAdapter fill a new typed container that is then returned. The variants differ only in the
' WHERE clause (none, by SaleProductRefundID, equality per parameter, or LIKE for string
' parameters) and in an optional ORDER BY. Every method shares one error path: the exception goes
' to a TraceObject scoped to the call, a thread abort is rethrown unchanged, and any other failure
' is wrapped in an ApplicationException that names the table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSaleProductRefunds

#Region " Select, public, dt by id "
    ' Retrieves the record from SaleProductRefunds by SaleProductRefundID, filling provided typed datatable
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
                                             ByVal intSaleProductRefundID As Integer) As clsDtSaleProductRefunds
        ' The TraceObject lives for the whole call, so it is disposed whether the query returns or
        ' throws, and both catch blocks can reach it to record the failure.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                ' The id is bound as a parameter rather than pasted into the text, so the command
                ' text is a compile-time constant that is the same for every id.
                Const strCommand As String = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]" & _
                    " WHERE [SaleProductRefundID] = @SaleProductRefundID"

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    ' Sixty seconds replaces the SqlCommand default of thirty. The same value is
                    ' repeated in every method of this class, so a change has to be made in each
                    ' one.
                    scmCommand.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Integer argument (int). An id with
                    ' no matching row is not an error: the table simply comes back with no rows.
                    scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dtSaleProductRefunds As New clsDtSaleProductRefunds
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards, but leaves an already open connection open. The caller may
                        ' therefore pass either state. Columns are matched to the typed table's
                        ' columns by name.
                        sdaAdapter.Fill(dtSaleProductRefunds)

                        Return dtSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                ' A ThreadAbortException is logged and then rethrown as is, so callers still see
                ' the abort and not an ApplicationException wrapper.
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                ' Any other failure is wrapped with the table name and the original message, and
                ' the original is kept as InnerException so the SQL error details survive.
                Throw New _
                    ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

    ' Retrieves the record from SaleProductRefunds by SaleProductRefundID, filling provided typed datatable
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                             ByVal scConnection As SqlConnection, _
                                             ByVal intSaleProductRefundID As Integer) As clsDtSaleProductRefunds
        ' Same query as GetDataTable, with an ORDER BY appended whose text comes from the caller.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                ' The text is built at run time, so it cannot be Const. strOrderBy is inserted
                ' verbatim after ORDER BY and must be valid T-SQL such as "[SaleID] DESC". When it
                ' is Nothing or empty, "(SELECT NULL)" keeps the clause syntactically complete
                ' while imposing no particular order.
                Dim strCommand As String = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]" & _
                    " WHERE [SaleProductRefundID] = @SaleProductRefundID" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dtSaleProductRefunds As New clsDtSaleProductRefunds
                        ' When the id matches rows, ordering only affects their sequence in the
                        ' table. When it matches none, the table is empty and the ORDER BY has no
                        ' effect.
                        sdaAdapter.Fill(dtSaleProductRefunds)

                        Return dtSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New _
                    ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

#End Region

#Region " Select, public, ds "
    ' Retrieves all records from the SaleProductRefunds table, filling provided typed dataset
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsSaleProductRefunds
        ' No WHERE clause is added, so every row of the table is loaded into memory in one call.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                Const strCommand As String = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]"

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        ' Passing "SaleProductRefunds" makes Fill write into the dataset table of
                        ' that name. If the dataset had no such table, Fill would create one
                        ' instead of using the typed table.
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New _
                    ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

    ' Retrieves all records from the SaleProductRefunds table, filling provided typed dataset
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                             ByVal scConnection As SqlConnection) As clsDsSaleProductRefunds
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                ' This builds the unfiltered query of GetDataSet, followed by the caller's ORDER
                ' BY text. Empty input falls back to "(SELECT NULL)", as in the other sort
                ' variants.
                Dim strCommand As String = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New _
                    ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

    ' Retrieves records matching provided parameters, filling provided typed dataset
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' Each SqlParameter becomes one equality test on the column of the same name. The
        ' parameter name minus its '@' is used as the column name, so names must match real
        ' columns exactly.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                Dim strCommand As String
                ' This collects one "[column] = @name" fragment per parameter, in argument order,
                ' for joining into the WHERE clause.
                Dim lstParams As New List(Of String)

                strCommand = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]"

                ' An empty ParamArray skips the loop entirely and the query returns the whole
                ' table.
                For Each spParam As SqlParameter In aspParams
                    ' A name without a leading '@' throws inside the Try. That exception is then
                    ' caught by the general handler below, so the caller receives an
                    ' ApplicationException whose InnerException is this one.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New _
                            ApplicationException( _
                                "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim removes '@' from both ends of the name. For example, a parameter
                    ' "@SaleID" with value 5 yields "[SaleID] = @SaleID", and adding
                    ' "@SaleProductID" gives "[SaleID] = @SaleID AND [SaleProductID] =
                    ' @SaleProductID".
                    lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & _
                                  spParam.ParameterName)
                Next

                ' The WHERE keyword is emitted only when at least one fragment exists, because
                ' "WHERE" followed by nothing is invalid SQL.
                If lstParams.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    ' The caller's own SqlParameter objects are attached to this command's
                    ' collection, so their names in the text and in the collection are guaranteed
                    ' to match. The same instances cannot be added to another command unless they
                    ' are first removed from this one.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New _
                    ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

    ' Retrieves records matching provided parameters, filling provided typed dataset
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                             ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' This combines the parameter filter of GetDataSet with a caller-supplied ORDER BY.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                Dim strCommand As String
                Dim lstParams As New List(Of String)

                strCommand = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]"

                ' Validation and fragment building are identical to GetDataSet. Any change to the
                ' naming rule must be made in every copy of this loop.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New _
                            ApplicationException( _
                                "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & _
                                  spParam.ParameterName)
                Next

                If lstParams.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                ' ORDER BY is appended after the optional WHERE, as T-SQL requires. With no
                ' parameters, the result is the whole table in the requested order.
                strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New _
                    ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

    ' Retrieves records matching provided parameters, filling provided typed dataset
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' This works like the parameter-filtered GetDataSet, except that string values are matched
        ' with LIKE instead of equality.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                Dim strCommand As String
                Dim lstParams As New List(Of String)

                strCommand = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New _
                            ApplicationException( _
                                "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The choice depends on the run-time type of Value, not on the parameter's
                    ' SqlDbType. For example, @RefundReason = "dam%" yields "[RefundReason] LIKE
                    ' @RefundReason" and matches any reason starting with "dam". Without
                    ' wildcards, the caller gets an exact-text comparison.
                    If TypeOf spParam.Value Is String Then
                        lstParams.Add( _
                            "[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & _
                            spParam.ParameterName)
                    Else
                        ' Values that are not strings use "=", including Nothing and DBNull.Value.
                        ' Under the default ANSI_NULLS setting, "= NULL" matches no rows.
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & _
                                      spParam.ParameterName)
                    End If
                Next

                If lstParams.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    ' Wildcards travel inside the parameter value, so '%' and '_' in a string
                    ' argument are treated as patterns, not literal characters.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New _
                    ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

    ' Retrieves records matching provided parameters, filling provided typed dataset
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                             ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' This is the LIKE filtering of GetDataSetLike followed by a caller-supplied ORDER BY.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                Dim strCommand As String
                Dim lstParams As New List(Of String)

                strCommand = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New _
                            ApplicationException( _
                                "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The same string-means-LIKE rule applies here, so a String parameter is
                    ' pattern-matched and anything else is compared with "=".
                    If TypeOf spParam.Value Is String Then
                        lstParams.Add( _
                            "[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & _
                            spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & _
                                      spParam.ParameterName)
                    End If
                Next

                If lstParams.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                ' The ORDER BY comes after the WHERE fragments. An empty strOrderBy becomes
                ' "(SELECT NULL)", leaving the row order up to the server.
                strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New _
                    ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

#End Region

#Region " Select, public, ds by Id "
    ' Retrieves the record from SaleProductRefunds by SaleProductRefundID, filling provided typed dataset
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                             ByVal intSaleProductRefundID As Integer) As clsDsSaleProductRefunds
        ' Same query and binding as GetDataTable, but the rows are delivered into the named table
        ' of a new typed dataset.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                Const strCommand As String = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]" & _
                    " WHERE [SaleProductRefundID] = @SaleProductRefundID"

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        ' Filling by table name keeps the result in the dataset's
                        ' "SaleProductRefunds" table, where the other dataset-returning methods of
                        ' this class also put their rows.
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

    ' Retrieves the record from SaleProductRefunds by SaleProductRefundID, filling provided typed dataset
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                             ByVal scConnection As SqlConnection, _
                                             ByVal intSaleProductRefundID As Integer) As clsDsSaleProductRefunds
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                ' The fixed WHERE on the id comes first, then the caller's ordering text, or
                ' "(SELECT NULL)" when none is given.
                Dim strCommand As String = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]" & _
                    " WHERE [SaleProductRefundID] = @SaleProductRefundID" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New _
                    ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

#End Region

#Region " Select, public, rw"
    ' Retrieves the record from SaleProductRefunds by SaleProductRefundID, filling provided typed dataset
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                            ByVal intSaleProductRefundID As Integer) As clsDsSaleProductRefunds
        ' The query, binding and result type are the same as GetDataSet by id. Only the method
        ' name in the wrapped error message differs.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                Const strCommand As String = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]" & _
                    " WHERE [SaleProductRefundID] = @SaleProductRefundID"

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    ' An unmatched id gives back a dataset whose table holds no rows, never
                    ' Nothing.
                    scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New ApplicationException( _
                    "clsDbSaleProductRefunds.GetRecord: Error retrieving data from table ""SaleProductRefunds""" & _
                    ": " & excException.Message, excException)
            End Try
        End Using
    End Function

    ' Retrieves records matching provided parameters, filling provided typed dataset
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' The equality filter is built exactly as in the parameter form of GetDataSet. With no
        ' parameters, every row is returned.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                Dim strCommand As String
                Dim lstParams As New List(Of String)

                strCommand = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    ' A missing '@' is reported through the general catch, wrapped once more with
                    ' this method's name.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New _
                            ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, "@SaleProductRefundID" with value 7 yields
                    ' "[SaleProductRefundID] = @SaleProductRefundID".
                    lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & _
                                  spParam.ParameterName)
                Next
                ' The fragments are joined with AND, so each added parameter narrows the result
                ' further.
                If lstParams.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New ApplicationException( _
                        "clsDbSaleProductRefunds.GetRecord: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function

    ' Retrieves records matching provided parameters, filling provided typed dataset
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
       ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' This is the LIKE-capable counterpart of the parameter form of GetRecord, with the same
        ' rules as GetDataSetLike.
        Using toTraceObject As TraceObject = New TraceObject()
            Try
                Dim strCommand As String
                Dim lstParams As New List(Of String)

                strCommand = _
                    "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                    " FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New _
                            ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only values whose run-time type is String are pattern-matched. Numbers and
                    ' nulls fall through to "=".
                    If TypeOf spParam.Value Is String Then
                        lstParams.Add( _
                            "[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & _
                            spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & _
                            spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(strCommand, scConnection)
                    scmCommand.CommandTimeout = 60

                    ' Every parameter named in the WHERE text is supplied here, so no name in the
                    ' text is left unbound at execution.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsSaleProductRefunds As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsSaleProductRefunds, "SaleProductRefunds")

                        Return dsSaleProductRefunds
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New ApplicationException( _
                        "clsDbSaleProductRefunds.GetRecord: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
        End Using
    End Function
#End Region

#Region " Select, dr "

    ' Retrieves the first record from the SaleProductRefunds Table and returns it in a data row
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
                                      ByVal stTransaction As SqlTransaction) As clsDrSaleProductRefunds
        ' The query has no filter, and this method returns only the first row the server delivers.
        ' Without an ORDER BY, which row comes first is not fixed.
        Using toTraceObject As TraceObject = New TraceObject()
            ' This starts as Nothing, so an empty table leads to a Nothing return rather than an
            ' exception.
            Dim drSaleProductRefunds As clsDrSaleProductRefunds = Nothing
            Try

                Const strCommand As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason]" & _
                                             " FROM [SaleProductRefunds]"

                ' The command is enlisted in the caller's transaction. This lets it read
                ' uncommitted changes made in that transaction, and it is also needed when the
                ' connection has an active transaction.
                Using scmCommand As New SqlCommand(strCommand, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtSaleProductRefunds As New clsDtSaleProductRefunds
                            ' The whole table is read even though only one row is used.
                            sdaAdapter.Fill(dtSaleProductRefunds)

                            ' This guard covers the empty-table case, because Rows(0) on an empty
                            ' collection would throw.
                            If dtSaleProductRefunds.Rows.Count > 0 Then
                                ' The cast succeeds because rows created by the typed table are of
                                ' its typed row class.
                                drSaleProductRefunds = DirectCast(dtSaleProductRefunds.Rows(0), clsDrSaleProductRefunds)
                            End If
                        End Using
                    End Using
                End Using
            Catch thrException As Threading.ThreadAbortException
                toTraceObject.Exception(thrException)

                Throw
            Catch excException As Exception
                toTraceObject.Exception(excException)

                Throw New _
                    ApplicationException( _
                        "clsDbSaleProductRefunds.GetDataRow: Error retrieving data from table ""SaleProductRefunds""" & _
                        ": " & excException.Message, excException)
            End Try
            ' The return sits after the Try so that both the found-row and no-row paths go through
            ' it. Both catch blocks throw, so this line is reached only on success.
            Return drSaleProductRefunds
        End Using
    End Function

#End Region
End Class
