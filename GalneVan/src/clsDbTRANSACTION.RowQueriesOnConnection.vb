' Reads rows of the TRANSACTION table into strongly-typed containers: a clsDsTRANSACTION dataset,
' a clsDtTRANSACTION table, or a single clsDrTRANSACTION row. The dataset methods open and close
' their own SqlConnection from g_strConnectionString. The row and table methods run on a
' connection the caller passes in and leave its lifetime to the caller. Methods that take a
' SqlParameter array build their WHERE clause from the parameter names, so each name must be "@"
' followed by a real column name. Every method logs failures through a TraceObject and rethrows
' them wrapped in ApplicationException, except ThreadAbortException, which is rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbTRANSACTION


    '===========================================================================
    '  Method :  GetDataSetLikeSort()
    ''' <summary>
    ''' Retrieves an instance of the strongly-typed dataset (clsDsTRANSACTION)
    ''' containing multiple rows specified by the selection criteria, sorted by the given order.
    ''' String criteria are matched with LIKE.
    ''' </summary>
    ''' <returns>clsDsTRANSACTION</returns>
    '===========================================================================
    Friend Overloads Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION
        ' The trace object spans the whole call, so both catch branches below can log through it
        ' before the exception leaves the method; the Using block disposes it on every exit path,
        ' including throws.
        Using clsTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim asParam As SqlParameter
                Dim asCriteria As New List(Of String)

                ' Every query in this class selects the same 25 columns in the same order, and the
                ' typed dataset is filled from them by column name. If a column is added or
                ' renamed, every copy of this list must change together or the methods will return
                ' differently shaped tables.
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION]"

                ' Each parameter becomes one criterion, and the column name is the parameter name
                ' with "@" trimmed from both ends. For example, "@fldProductCode" with value "AB%"
                ' gives "[fldProductCode] LIKE @fldProductCode", while "@fldBatchID" with value 12
                ' gives "[fldBatchID] = @fldBatchID". The name goes into the SQL text as-is inside
                ' brackets, so it has to be an existing column.
                For Each asParam In aspParams
                    ' The check runs before any SQL is sent. The ApplicationException thrown here
                    ' is caught by the general catch below and wrapped a second time, so callers
                    ' find this message in InnerException.
                    If Not asParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A Nothing or DBNull value is not a String, so it takes the "="
                    ' branch. Wildcards such as % must be inside the value itself; "AB" with no
                    ' wildcard matches only "AB".
                    If TypeOf (asParam.Value) Is String Then
                        asCriteria.Add("[" & asParam.ParameterName.Trim("@"c) & "] LIKE " & _
                                       asParam.ParameterName)
                    Else
                        asCriteria.Add("[" & asParam.ParameterName.Trim("@"c) & "] = " & _
                                       asParam.ParameterName)
                    End If
                Next

                ' With no parameters the query has no WHERE clause and returns every row of the
                ' table.
                If asCriteria.Count > 0 Then
                    ' Criteria are joined with AND, so a row must satisfy all of them. Two
                    ' parameters give " WHERE [fldProductCode] LIKE @fldProductCode AND
                    ' [fldBatchID] = @fldBatchID".
                    strSQL &= " WHERE " & Join(asCriteria.ToArray, " AND ")
                End If

                ' The sort text is pasted into the SQL, so it is checked first. The pattern
                ' accepts a comma-separated list of column names. Each name may be bracketed, may
                ' carry one "name." prefix, and may be followed by ASC or DESC in any case.
                ' "fldTransactionDateTime DESC, [fldBatchID]" passes. An empty string fails
                ' because at least one word is required, and "fldBatchID + 1" fails because
                ' operators are not allowed. A Nothing value makes Regex.IsMatch throw
                ' ArgumentNullException, which the general catch wraps.
                If Not Regex.IsMatch(strOrderBy, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' The checked text is appended verbatim, so column names in it are resolved by SQL
                ' Server against the TRANSACTION table.
                strSQL &= " ORDER BY " & strOrderBy

                ' Each call opens its own connection from the shared connection string. The Using
                ' block disposes it even when Fill throws, so nothing stays open after an error.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The command is allowed five seconds. A slower query raises a
                        ' SqlException, which reaches the caller wrapped in ApplicationException.
                        scCommand.CommandTimeout = 5
                        ' The caller's SqlParameter objects are added to the command themselves,
                        ' so their names must match the placeholders built above. A parameter held
                        ' by one command's collection is rejected by another, so callers should
                        ' build fresh parameters for each call.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Assigning to the function name sets the return value. A new dataset
                            ' is created on every call, so results from earlier calls are never
                            ' merged in.
                            GetDataSetLikeSort = New clsDsTRANSACTION
                            ' Rows go into the dataset's table named "TRANSACTION". When no row
                            ' matches, that table is empty and the dataset itself is still
                            ' returned.
                            sdaAdapter.Fill(GetDataSetLikeSort, "TRANSACTION")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                ' ThreadAbortException is caught on its own so it is logged and rethrown as
                ' itself, not wrapped. Code above this method that looks for a thread abort
                ' therefore still sees one.
                clsTrace.Exception(exError)
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Every other failure is logged and then wrapped, with the original exception kept
                ' as InnerException and its message appended. This includes SQL errors, timeouts,
                ' a rejected sort order and a bad parameter name.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try
        End Using
    End Function

    '===========================================================================
    '  Method :  GetDataSet()
    ''' <summary>
    ''' Retrieves an instance of the strongly-typed dataset (clsDsTRANSACTION)
    ''' containing the rows with the given transaction ID.
    ''' </summary>
    ''' <returns>clsDsTRANSACTION</returns>
    '===========================================================================
    Friend Overloads Shared Function GetDataSet(ByVal lngfldTransactionID As Long) As clsDsTRANSACTION
        Using clsTrace As New TraceObject
            Try
                Dim strSQL As String

                ' Filters on the transaction ID through a parameter, so the value never becomes
                ' part of the SQL text.
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION] " & _
                         "WHERE [fldTransactionID] = @fldTransactionID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' AddWithValue infers the parameter type from the Long argument, so an ID
                        ' such as 42 is sent as a bigint value rather than as text.
                        scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetDataSet = New clsDsTRANSACTION
                            ' A new dataset is filled on each call. If no row has the given ID,
                            ' its TRANSACTION table is empty.
                            sdaAdapter.Fill(GetDataSet, "TRANSACTION")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                ' Logged and rethrown unchanged, for the same reason as in the other methods.
                clsTrace.Exception(exError)
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Logs the failure and wraps it with the original kept as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try
        End Using
    End Function

    '===========================================================================
    '  Method :  GetDataSetSort()
    ''' <summary>
    ''' Retrieves an instance of the strongly-typed dataset (clsDsTRANSACTION)
    ''' containing the rows with the given transaction ID, sorted by the given order.
    ''' </summary>
    ''' <returns>clsDsTRANSACTION</returns>
    '===========================================================================
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                                    ByVal lngfldTransactionID As Long) As clsDsTRANSACTION
        Using clsTrace As New TraceObject
            Try
                Dim strSQL As String

                ' Here the sort order is checked before the SQL string is built, and in any case
                ' before a connection is opened. A rejected value therefore costs no database
                ' round trip. The same pattern and rules apply as in GetDataSetLikeSort.
                If Not Regex.IsMatch(strOrderBy, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' The checked sort text is appended directly after the ID filter. When more than
                ' one row has the ID, the order among those rows follows strOrderBy.
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION] " & _
                         "WHERE [fldTransactionID] = @fldTransactionID ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The ID travels as a parameter, while the sort text is part of the SQL
                        ' string; only the sort text goes through the regex check.
                        scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetDataSetSort = New clsDsTRANSACTION
                            ' The result is returned in a new dataset, which may hold no rows.
                            sdaAdapter.Fill(GetDataSetSort, "TRANSACTION")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                clsTrace.Exception(exError)
                ' Rethrown unchanged so a thread abort is not turned into an ApplicationException.
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Logs and wraps the failure, with the original kept as InnerException for callers
                ' that need the SQL error details.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try
        End Using
    End Function

    '===========================================================================
    '  Method :  GetRecord()
    ''' <summary>
    ''' Retrieves a single row (single record) based on Primary key in a 'strongly-typed dataset'
    ''' (clsDsTRANSACTION).
    ''' </summary>
    ''' <returns>clsDsTRANSACTION.</returns>
    '===========================================================================
    Friend Overloads Shared Function GetRecord(ByVal lngfldTransactionID As Long) As clsDsTRANSACTION
        Using clsTrace As New TraceObject
            Try
                Dim strSQL As String

                ' Runs the same ID query as GetDataSet(Long), so the two overloads return the same
                ' rows; only the method name in the error message differs.
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION] " & _
                         "WHERE [fldTransactionID] = @fldTransactionID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' AddWithValue sends the Long as a typed parameter, so no formatting of
                        ' the number is involved.
                        scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetRecord = New clsDsTRANSACTION
                            ' Rows are returned inside a dataset, so callers read them from its
                            ' "TRANSACTION" table and must handle it being empty.
                            sdaAdapter.Fill(GetRecord, "TRANSACTION")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                clsTrace.Exception(exError)
                ' Logged and rethrown as-is.
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Wrapped with the original as InnerException after logging.
                Throw New ApplicationException("clsDbTRANSACTION.GetRecord: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try
        End Using
    End Function

    '===========================================================================
    '  Method :  GetRecord()
    ''' <summary>
    ''' Retrieves the rows matching the given parameters exactly in a 'strongly-typed dataset'
    ''' (clsDsTRANSACTION).
    ''' </summary>
    ''' <returns>clsDsTRANSACTION.</returns>
    '===========================================================================
    Friend Overloads Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION
        Using clsTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim asParam As SqlParameter
                Dim asCriteria As New List(Of String)

                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION]"

                ' Unlike the Like variants, every criterion here uses "=" whatever the value type.
                ' A string such as "AB%" is compared literally, and % is not treated as a
                ' wildcard.
                For Each asParam In aspParams
                    ' A name without the leading "@" is rejected, because the code derives the
                    ' column name by trimming "@" and uses the full name as the placeholder.
                    If Not asParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    asCriteria.Add("[" & asParam.ParameterName.Trim("@"c) & "] = " & _
                                   asParam.ParameterName)
                Next

                ' With an empty parameter array there is no WHERE clause, so every row is
                ' returned.
                If asCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(asCriteria.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The same parameter objects whose names built the criteria are attached
                        ' here, so every placeholder in the SQL has a matching value.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetRecord = New clsDsTRANSACTION
                            ' Matching rows fill a new dataset, with no ORDER BY, so row order is
                            ' whatever the server returns.
                            sdaAdapter.Fill(GetRecord, "TRANSACTION")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                clsTrace.Exception(exError)
                ' Rethrown without wrapping.
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Logged and wrapped, including the ApplicationException raised for a missing "@".
                Throw New ApplicationException("clsDbTRANSACTION.GetRecord: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try
        End Using
    End Function

    '===========================================================================
    '  Method :  GetRecordLike()
    ''' <summary>
    ''' Retrieves the rows matching the given parameters in a 'strongly-typed dataset'
    ''' (clsDsTRANSACTION). String parameters are matched with LIKE.
    ''' </summary>
    ''' <returns>clsDsTRANSACTION.</returns>
    '===========================================================================
    Friend Overloads Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION
        Using clsTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim asParam As SqlParameter
                Dim asCriteria As New List(Of String)

                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION]"

                ' The same criteria rules as GetDataSetLikeSort: String values use LIKE, and every
                ' other value uses "=". For example, "@fldOperatorCode" with value "7%" matches
                ' every operator code starting with 7.
                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    ' The test is on the runtime type of Value, so a string column passed a
                    ' non-string value is compared with "=".
                    If TypeOf (asParam.Value) Is String Then
                        asCriteria.Add("[" & asParam.ParameterName.Trim("@"c) & "] LIKE " & _
                                       asParam.ParameterName)
                    Else
                        asCriteria.Add("[" & asParam.ParameterName.Trim("@"c) & "] = " & _
                                       asParam.ParameterName)
                    End If
                Next

                ' No parameters means no filter and the whole table is returned.
                If asCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(asCriteria.ToArray, " AND ")
                End If

                ' The method owns this connection, which is opened and closed within the call.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The caller's parameter objects are attached as-is, so each must have a
                        ' name matching one of the placeholders built above.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetRecordLike = New clsDsTRANSACTION
                            ' Results go into a new dataset without any ORDER BY, so callers that
                            ' need an order must sort it themselves or use GetDataSetLikeSort.
                            sdaAdapter.Fill(GetRecordLike, "TRANSACTION")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                clsTrace.Exception(exError)
                ' Logged and rethrown unchanged.
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Logged and wrapped with the original as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetRecord: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try
        End Using
    End Function

    '===========================================================================
    '
    '  Method :  GetDataRow()
    '
    '  Purpose:  Retrieves the first row of the table in a 'strongly-typed datarow'
    '            (clsDrTRANSACTION).
    '
    '  Inputs:   Connection
    '
    '  Outputs:  clsDrTRANSACTION
    '
    '  Returns:  drReturnRow
    '
    '===========================================================================

    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrTRANSACTION
        ' The trace object wraps the whole body, including the Return, so it is disposed after the
        ' result is chosen.
        Using clsTrace As New TraceObject
            ' Starts as Nothing, and that is what callers receive when the query returns no rows.
            Dim drReturnRow As clsDrTRANSACTION = Nothing

            Try
                Dim strSQL As String

                ' No WHERE and no ORDER BY, so the whole table is read and only the first row is
                ' kept; which row comes first is not fixed by the query.
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION]"

                ' The command runs on the caller's connection, and the method neither opens nor
                ' closes it. SqlDataAdapter.Fill opens a closed connection for the duration of the
                ' fill and closes it again, and it leaves an open connection open.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' A fresh typed table receives the rows for each call, so rows from
                        ' earlier calls never appear in the result.
                        Using dt As New clsDtTRANSACTION()
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' Only the first row is kept, and any further rows are discarded.
                                drReturnRow = dt.Rows(0)
                            End If
                        End Using

                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                clsTrace.Exception(exError)
                ' Logged and rethrown unchanged.
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Logged and wrapped with the original exception as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

            ' The return sits after the Try block, so it is reached only when no exception
            ' escaped, and gives Nothing when the table was empty.
            Return drReturnRow
        End Using
    End Function
    '
    '===========================================================================
    '
    '  Method :  GetDataRow(, params)
    '
    '  Purpose:  Retrieves the first row matching the given parameters in a 'strongly-typed datarow'
    '            (clsDrTRANSACTION).
    '
    '  Inputs:   Connection
    '            Params
    '
    '  Outputs:  clsDrTRANSACTION
    '
    '  Returns:  drReturnRow
    '
    '===========================================================================

    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
                                                ByVal ParamArray aspParams() As SqlParameter) As clsDrTRANSACTION
        Using clsTrace As New TraceObject
            ' Stays Nothing when no row matches the criteria.
            Dim drReturnRow As clsDrTRANSACTION = Nothing

            Try
                Dim strSQL As String
                Dim asParam As SqlParameter
                Dim asCriteria As New List(Of String)

                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION]"

                ' Each parameter adds an exact "=" criterion on the column named by the parameter
                ' without its "@"; string values are not matched with LIKE here.
                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    asCriteria.Add("[" & asParam.ParameterName.Trim("@"c) & "] = " & _
                                   asParam.ParameterName)
                Next

                ' An empty parameter array leaves the query unfiltered, and the first row of the
                ' whole table is returned.
                If asCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(asCriteria.ToArray, " AND ")
                End If

                ' Runs on the caller's connection, whose open or closed state is left as it was
                ' found.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The caller's parameter objects are attached directly to this command.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        Using dt As New clsDtTRANSACTION()
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' When several rows match, only the first is returned and the
                                ' order is not fixed by the query.
                                drReturnRow = dt.Rows(0)
                            End If
                        End Using

                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                clsTrace.Exception(exError)
                ' Logged and rethrown unchanged.
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Logged and wrapped with the original exception kept as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

            ' Returns Nothing when nothing matched, and the first matching row otherwise.
            Return drReturnRow
        End Using
    End Function

    '===========================================================================
    '
    '  Method :  GetDataRowLike(, params)
    '
    '  Purpose:  Retrieves the first row matching the given parameters in a 'strongly-typed datarow'
    '            (clsDrTRANSACTION). String parameters are matched with LIKE.
    '
    '  Inputs:   Connection
    '            Params
    '
    '  Outputs:  clsDrTRANSACTION
    '
    '  Returns:  drReturnRow
    '
    '===========================================================================

    Friend Overloads Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, _
                                                    ByVal ParamArray aspParams() As SqlParameter) As clsDrTRANSACTION
        Using clsTrace As New TraceObject
            ' Remains Nothing if no row satisfies the criteria.
            Dim drReturnRow As clsDrTRANSACTION = Nothing

            Try
                Dim strSQL As String
                Dim asParam As SqlParameter
                Dim asCriteria As New List(Of String)

                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION]"

                ' The same criteria rules as the other Like methods: String values use LIKE and
                ' every other value uses "=". "@fldProductEAN" with value "%123" matches EANs
                ' ending in 123.
                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    ' Decided by the runtime type of Value, so callers control LIKE or "=" by the
                    ' type of value they pass.
                    If TypeOf (asParam.Value) Is String Then
                        asCriteria.Add("[" & asParam.ParameterName.Trim("@"c) & "] LIKE " & _
                                       asParam.ParameterName)
                    Else
                        asCriteria.Add("[" & asParam.ParameterName.Trim("@"c) & "] = " & _
                                       asParam.ParameterName)
                    End If
                Next

                ' No parameters means no filter.
                If asCriteria.Count > 0 Then
                    strSQL &= " WHERE " & Join(asCriteria.ToArray, " AND ")
                End If

                ' Uses the caller's connection without opening or closing it here.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The parameter objects themselves are attached, so they supply the values for
                    ' the placeholders built above.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        Using dt As New clsDtTRANSACTION()
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' Only the first of possibly many matches is kept, which makes
                                ' broad LIKE patterns return an arbitrary single row.
                                drReturnRow = dt.Rows(0)
                            End If
                        End Using

                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                clsTrace.Exception(exError)
                ' Logged and rethrown as-is.
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Logged and wrapped with the original exception kept as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

            ' Nothing signals that no row matched.
            Return drReturnRow
        End Using
    End Function

    '===========================================================================
    '
    '  Method :  GetDataRow(, Primary Key)
    '
    '  Purpose:  Retrieves a single row (single record) based on Primary key in a 'strongly-typed datarow'
    '            (clsDrTRANSACTION).
    '
    '  Inputs:   Connection
    '            Primary key
    '
    '  Outputs:  clsDrTRANSACTION
    '
    '  Returns:  drReturnRow
    '
    '===========================================================================

    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
                                                ByVal lngfldTransactionID As Long) As clsDrTRANSACTION
        Using clsTrace As New TraceObject
            ' Stays Nothing if no row has the given ID.
            Dim drReturnRow As clsDrTRANSACTION = Nothing

            Try
                Dim strSQL As String

                ' Filters on fldTransactionID only, so at most the rows carrying that ID are read.
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION] " & _
                         "WHERE [fldTransactionID] = @fldTransactionID"

                ' Runs on the caller's connection and leaves its state to the caller.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The Long ID is sent as a typed parameter value.
                    scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        Using dt As New clsDtTRANSACTION()
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' Keeps the first row returned for the ID.
                                drReturnRow = dt.Rows(0)
                            End If
                        End Using

                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                clsTrace.Exception(exError)
                ' Logged and rethrown unchanged.
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Logged and wrapped with the original exception kept as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataRow: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

            ' Nothing means no row has this ID.
            Return drReturnRow
        End Using
    End Function

    '===========================================================================
    '
    '  Method :  GetDataTable
    '
    '  Purpose:  Retrieves all rows of the table in a 'strongly-typed datatable'
    '            (clsDtTRANSACTION).
    '
    '  Inputs:   Connection
    '
    '  Returns:  clsDtTRANSACTION
    '
    '===========================================================================

    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtTRANSACTION
        ' The trace object logs any failure before it is rethrown.
        Using clsTrace As New TraceObject
            Try
                Dim strSQL As String

                ' Reads every row of the table with no filter or ordering.
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], " & _
                         "[fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], " & _
                         "[fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], " & _
                         "[fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
                         "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
                         "[fldTransactionCustomer], [fldExternalSerial] " & _
                         "FROM [TRANSACTION]"

                ' Uses the caller's connection, which Fill opens and closes itself if it was
                ' passed closed.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' A new typed table is returned on each call, and it is empty, not
                        ' Nothing, when the table has no rows.
                        GetDataTable = New clsDtTRANSACTION()
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                clsTrace.Exception(exError)
                ' Logged and rethrown unchanged.
                Throw

            Catch exError As Exception
                clsTrace.Exception(exError)
                ' Logged and wrapped with the original exception kept as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try
        End Using
    End Function


End Class
