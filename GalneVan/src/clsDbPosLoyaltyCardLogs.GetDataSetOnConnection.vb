Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs

#Region "Select Methods"

    'Retrieving Records
    'LIKE SELECTS
    '   GetDataSetLike - To return a Dataset of Records like the values we are passing
    '   GetRecordLike - To retrieve records like a passed in object
    '   GetDataRowLike - To retrieve records like a passed in object - only returns the FIRST DataRow
    '   Performs a LIKE select on any parameters we pass in rather than look on PrimaryKey
    '   May return multiple records based on the parameters you pass in.  Therefore GetRecord and GetDataRow
    '   (without the Like term) will search on exact matches.
    'GetRecord or GetDataRow and GetDataSet
    'Use a GetDataSet if you want to retrieve multiple records and place them in a dataset
    '   generally used when passing a WHERE statement or need to wrap the data around a dataview
    'GetRecord is a method to pass in parameter names and values to retrieve a specific record in the database
    'GetDataRow is a method to retrieve a strong Typed object to carry a single record
    'GetDataTable is a method to retrieve all records from the database.  It differs from a DataSet in that it
    '   only carries reference to a single table (or view) whereas a DataSet can carry multiple tables and
    '   relations between them.

#Region "Internal Select Methods"

    'Select based on a Like statement take any number of parameters and AND them all together on the WHERE statement
    'Returns a DataSet of Results
    'LIKE has wildcards so where a normal SELECT statement would just look for a match, a LIKE operator will
    'look for search patterns and any character match indicated by "%".  So passing a "Value%" would
    'look for the beginning of the string match with "Value".  Whereas passing a "Value" would look exactly for
    'the word "Value" in the field requested.
    'This allows much more flexible and dynamic searches on the data.
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs
        ' Runs a SELECT of all eight columns filtered by the passed parameters and returns a
        ' new typed dataset. The command carries no transaction, so the connection must not
        ' have a pending local transaction, or SqlClient refuses to run it. The tracer is
        ' disposed on every exit, including thrown exceptions.
        Using otiTracer As New modPerformance.TraceObject
            Dim dsReturn As clsDsPosLoyaltyCardLogs

            Try
                Dim asColumnNames As New List(Of String)
                ' Fill matches result columns to the typed table's columns by name. A column
                ' renamed or aliased here would be added as a new column rather than filling
                ' the typed one.
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs]"

                For Each spParameter As SqlParameter In aspParams
                    ' The column name is taken from the parameter name itself, so each
                    ' parameter must be named after a column of PosLoyaltyCardLogs. A name
                    ' without the leading "@" is refused before any SQL is built.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                            spParameter.ParameterName)
                    End If
                    ' A String value becomes a LIKE test. Any other value, including Nothing
                    ' or DBNull, becomes an equality test. Example: "@CardLogID" holding a
                    ' Guid gives "[CardLogID] = @CardLogID", and the same parameter holding a
                    ' String gives "[CardLogID] LIKE @CardLogID". Trim strips every "@" at
                    ' either end, so "@@CardLogID" maps to the same column. A DBNull value
                    ' gives "= NULL", which matches no rows under the default ANSI_NULLS
                    ' setting.
                    If TypeOf spParameter.Value Is String Then
                        'Should we want to use "Like" comparison, else all fields are generated
                        'with "=" comparison
                        asColumnNames.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                            " LIKE " & spParameter.ParameterName)
                    Else
                        'Values other than strings should be compared using an =
                        asColumnNames.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                            " = " & spParameter.ParameterName)
                    End If
                Next
                ' With no parameters no WHERE is added and every row of the table is returned.
                ' Conditions are joined with AND, so each added parameter narrows the result.
                If asColumnNames.Count > 0 Then
                    strSql &= " WHERE " & Join(asColumnNames.ToArray(), " AND ")
                End If
                Using cmdToExecute As New SqlCommand(strSql, scConnection)
                    ' Sixty seconds, double the SqlCommand default of thirty.
                    cmdToExecute.CommandTimeout = 60
                    ' AddRange attaches the caller's own SqlParameter objects to this command.
                    ' A SqlParameter can belong to only one parameter collection at a time.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    'Create the DataAdapter & DataSet
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        ' Fill is given the name "PosLoyaltyCardLogs" so the rows go into the
                        ' dataset table of that name rather than a default table called
                        ' "Table". Fill opens a closed connection and closes it again
                        ' afterwards, and it leaves an already open connection open.
                        dsReturn = New clsDsPosLoyaltyCardLogs

                        'Fill the DataSet.
                        daToExecute.Fill(dsReturn, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is caught first and rethrown unchanged, so the general
                ' handler below does not wrap a thread abort in an ApplicationException. The
                ' two Catch blocks must stay in this order.
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                ' Every other failure, from the database or elsewhere, reaches the caller as
                ' an ApplicationException with the original as InnerException.
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            ' Reached only when the query succeeded, since every failure leaves by Throw;
            ' dsReturn is always assigned here.
            Return dsReturn
        End Using
    End Function

    'Select based on a Like statement take any number of parameters and AND them all together on the WHERE statement
    'Returns a DataSet of Results sorted by the passed in ORDER BY clause
    'LIKE has wildcards so where a normal SELECT statement would just look for a match, a LIKE operator will
    'look for search patterns and any character match indicated by "%".  So passing a "Value%" would
    'look for the beginning of the string match with "Value".  Whereas passing a "Value" would look exactly for
    'the word "Value" in the field requested.
    'This allows much more flexible and dynamic searches on the data.
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs
        ' Same filtering as GetDataSetLike, with the validated ORDER BY appended after the
        ' WHERE clause.
        Using otiTracer As New modPerformance.TraceObject
            Dim dsReturn As clsDsPosLoyaltyCardLogs

            Try
                Dim asColumnNames As New List(Of String)
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs]"

                For Each spParameter As SqlParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                            spParameter.ParameterName)
                    End If
                    If TypeOf spParameter.Value Is String Then
                        'Should we want to use "Like" comparison, else all fields are generated
                        'with "=" comparison
                        asColumnNames.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                            " LIKE " & spParameter.ParameterName)
                    Else
                        'Values other than strings should be compared using an =
                        asColumnNames.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                            " = " & spParameter.ParameterName)
                    End If
                Next
                If asColumnNames.Count > 0 Then
                    strSql &= " WHERE " & Join(asColumnNames.ToArray(), " AND ")
                End If
                ' The ORDER BY text cannot be sent as a parameter, so it is checked to hold
                ' only word characters, whitespace, square brackets, commas and dots. Example:
                ' "[CardLogTimestamp] DESC, [CardID]" passes, while text with a quote,
                ' semicolon, parenthesis or hyphen is rejected. A Nothing value makes
                ' Regex.IsMatch throw, and that exception is wrapped like any other failure.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                ' The sort columns must be columns of this query. \w also accepts Unicode
                ' letters and digits.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmdToExecute As New SqlCommand(strSql, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)

                    'Create the DataAdapter & DataSet
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        dsReturn = New clsDsPosLoyaltyCardLogs

                        'Fill the DataSet.
                        daToExecute.Fill(dsReturn, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    'Routine to return a single record based on the primary key value.  Returns a DataSet
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
            ByVal guidCardLogID As Guid) As clsDsPosLoyaltyCardLogs
        ' Looks up by CardLogID only. Returns an empty dataset, not Nothing, when no row has
        ' that id.
        Using otiTracer As New modPerformance.TraceObject
            Dim dsReturn As clsDsPosLoyaltyCardLogs

            Try
                'Return the requested row
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs] " & _
                        "WHERE [CardLogID] = @CardLogID"
                Using cmdToExecute As New SqlCommand(strSql, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    ' AddWithValue infers the type from the Guid, so the value is sent as
                    ' uniqueidentifier.
                    cmdToExecute.Parameters.AddWithValue("@CardLogID", guidCardLogID)

                    'Create the DataAdapter & DataSet
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        dsReturn = New clsDsPosLoyaltyCardLogs

                        'Fill the DataSet.
                        daToExecute.Fill(dsReturn, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    'Routine to return a single record based on the primary key value.  Returns a DataSet
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal guidCardLogID As Guid) As clsDsPosLoyaltyCardLogs
        ' Key lookup with a sort clause. The ORDER BY applies only to the rows matching the
        ' one CardLogID.
        Using otiTracer As New modPerformance.TraceObject
            Dim dsReturn As clsDsPosLoyaltyCardLogs

            Try
                ' Checked before the SQL text is built, using the same character rule as
                ' GetDataSetLikeSort.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                'Return the requested row
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs] " & _
                        "WHERE [CardLogID] = @CardLogID" & _
                        " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmdToExecute As New SqlCommand(strSql, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddWithValue("@CardLogID", guidCardLogID)

                    'Create the DataAdapter & DataSet
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        dsReturn = New clsDsPosLoyaltyCardLogs

                        'Fill the DataSet.
                        daToExecute.Fill(dsReturn, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    'Internal routine will return a DataSet populated with the record matching the primary key passed in
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
            ByVal guidCardLogID As Guid) As clsDsPosLoyaltyCardLogs
        ' Same query and result as GetDataSet with a Guid; only the method name in the error
        ' text differs.
        Using otiTracer As New modPerformance.TraceObject
            Dim dsReturn As clsDsPosLoyaltyCardLogs

            Try
                'Return the requested row
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs] " & _
                        "WHERE [CardLogID] = @CardLogID"
                Using cmdToExecute As New SqlCommand(strSql, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddWithValue("@CardLogID", guidCardLogID)

                    'Create the DataAdapter & DataSet
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        dsReturn = New clsDsPosLoyaltyCardLogs

                        'Fill the DataSet.
                        daToExecute.Fill(dsReturn, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetRecord: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    'Internal routine will return a DataSet based on the parameters passed in
    'This routine also will disallow unsafe/unwanted queries against the database as we will check for things
    'like a preceeding "@".
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs
        ' Every parameter is compared with "=", strings included. A "%" or "_" in a string
        ' value is therefore matched as a literal character here.
        Using otiTracer As New modPerformance.TraceObject
            Dim dsReturn As clsDsPosLoyaltyCardLogs

            Try
                Dim asColumnNames As New List(Of String)
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs]"
                For Each spParameter As SqlParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                            spParameter.ParameterName)
                    End If
                    ' Example: "@CardID" gives "[CardID] = @CardID".
                    asColumnNames.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                        " = " & spParameter.ParameterName)
                Next
                ' No parameters means no WHERE, so the whole table is returned.
                If asColumnNames.Count > 0 Then
                    strSql &= " WHERE " & Join(asColumnNames.ToArray(), " AND ")
                End If
                Using cmdToExecute As New SqlCommand(strSql, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)

                    'Create the DataAdapter & DataSet
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        dsReturn = New clsDsPosLoyaltyCardLogs

                        'Fill the DataSet.
                        daToExecute.Fill(dsReturn, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetRecord: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    'Internal routine will return a DataSet based on the parameters passed in
    'This routine also will disallow unsafe/unwanted queries against the database as we will check for things
    'like a preceeding "@".  This particular method will perform a LIKE statement on the string fields which will
    'allow searches based on wildcards or that meet a portion of the requested search value only.  Passing a
    'string like "Value%" will match anything starting with the word Value.
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs
        ' Builds the same query as GetDataSetLike; only the method name in the error text
        ' differs.
        Using otiTracer As New modPerformance.TraceObject
            Dim dsReturn As clsDsPosLoyaltyCardLogs

            Try
                Dim asColumnNames As New List(Of String)
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs]"
                For Each spParameter As SqlParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                            spParameter.ParameterName)
                    End If
                    ' Under LIKE, "%" matches any run of characters and "_" matches any single
                    ' character. A string value containing either as data can therefore match
                    ' more rows than its exact text.
                    If TypeOf spParameter.Value Is String Then
                        'Should we want to use "Like" comparison, else all fields are generated
                        'with "=" comparison
                        asColumnNames.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                            " LIKE " & spParameter.ParameterName)
                    Else
                        'Values other than strings should be compared using an =
                        asColumnNames.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                            " = " & spParameter.ParameterName)
                    End If
                Next
                If asColumnNames.Count > 0 Then
                    strSql &= " WHERE " & Join(asColumnNames.ToArray(), " AND ")
                End If
                Using cmdToExecute As New SqlCommand(strSql, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)

                    'Create the DataAdapter & DataSet
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        dsReturn = New clsDsPosLoyaltyCardLogs

                        'Fill the DataSet.
                        daToExecute.Fill(dsReturn, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetRecord: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function
#End Region

#Region "Shared Select Methods"

    'Routine to return a DataRow contained in a type strong object
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction) As clsDrPosLoyaltyCardLogs
        ' Fetches the whole table only to return its first row. Without ORDER BY, SQL Server
        ' does not define which row comes first. Returns Nothing when the table is empty.
        Using otiTracer As New modPerformance.TraceObject
            Dim drReturn As clsDrPosLoyaltyCardLogs = Nothing

            Try
                'Return the requested row
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs]"
                ' stTransaction must be the connection's pending transaction, or Nothing when
                ' there is none. SqlClient rejects a command whose transaction does not match
                ' its connection.
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    'Create the DataAdapter & DataTable
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        ' The table is disposed on leaving this block, while the returned row
                        ' still refers to it through its Table property.
                        Using dtReturn As New clsDtPosLoyaltyCardLogs
                            'Fill the DataTable.
                            daToExecute.Fill(dtReturn)
                            ' Nothing is returned when no row came back, so callers must check
                            ' for it.
                            If dtReturn.Rows.Count > 0 Then
                                drReturn = DirectCast(dtReturn.Rows(0), clsDrPosLoyaltyCardLogs)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

    'Routine returns a record contained in a type-strong object.  This allows a cleaner shortcut to a
    'particular record.
    'It accepts a list of parameters to send to the database to query against
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCardLogs
        ' Equality-only filter like GetRecord, returning the first matching row or Nothing.
        ' When several rows match, which one is first is not defined, since the query has no
        ' ORDER BY.
        Using otiTracer As New modPerformance.TraceObject
            Dim drReturn As clsDrPosLoyaltyCardLogs = Nothing

            Try
                Dim asColumnNames As New List(Of String)
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs]"
                For Each spParameter As SqlParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                            spParameter.ParameterName)
                    End If
                    ' Strings are matched exactly here; GetDataRowLike is the wildcard form.
                    asColumnNames.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                        " = " & spParameter.ParameterName)
                Next
                If asColumnNames.Count > 0 Then
                    strSql &= " WHERE " & Join(asColumnNames.ToArray(), " AND ")
                End If
                ' The same transaction rule applies as in the parameterless GetDataRow.
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)

                    'Create the DataAdapter & DataTable
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        Using dtReturn As New clsDtPosLoyaltyCardLogs
                            'Fill the DataTable.
                            daToExecute.Fill(dtReturn)
                            If dtReturn.Rows.Count > 0 Then
                                drReturn = DirectCast(dtReturn.Rows(0), clsDrPosLoyaltyCardLogs)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

    'Routine returns a record contained in a type-strong object.  This allows a cleaner shortcut to a
    'particular record.
    'It accepts a list of parameters to send to the database to query against
    'This method differs from the GetDataRow in that it performs a LIKE query on string values rather than a =.
    'This enables the use of wildcards or a select based on a portion of a field as opposed to having to send
    'the exact value to be matched.
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCardLogs
        ' Same as the parameter form of GetDataRow, but string values use LIKE. With a
        ' wildcard value several rows can match, and only the first, in no defined order, is
        ' returned.
        Using otiTracer As New modPerformance.TraceObject
            Dim drReturn As clsDrPosLoyaltyCardLogs = Nothing

            Try
                Dim asColumnNames As New List(Of String)
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs]"
                For Each spParameter As SqlParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _
                            spParameter.ParameterName)
                    End If
                    ' "%" and "_" in a string value act as wildcards here.
                    If TypeOf spParameter.Value Is String Then
                        'Should we want to use "Like" comparison, else all fields are generated
                        'with "=" comparison
                        asColumnNames.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                            " LIKE " & spParameter.ParameterName)
                    Else
                        'Values other than strings should be compared using an =
                        asColumnNames.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                            " = " & spParameter.ParameterName)
                    End If
                Next
                If asColumnNames.Count > 0 Then
                    strSql &= " WHERE " & Join(asColumnNames.ToArray(), " AND ")
                End If
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)

                    'Create the DataAdapter & DataTable
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        Using dtReturn As New clsDtPosLoyaltyCardLogs
                            'Fill the DataTable.
                            daToExecute.Fill(dtReturn)
                            If dtReturn.Rows.Count > 0 Then
                                drReturn = DirectCast(dtReturn.Rows(0), clsDrPosLoyaltyCardLogs)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

    'Routine to return a DataRow contained in a type strong object
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, ByVal guidCardLogID As Guid) As clsDrPosLoyaltyCardLogs
        ' Key lookup run inside the passed transaction. Returns Nothing when the id is absent.
        Using otiTracer As New modPerformance.TraceObject
            Dim drReturn As clsDrPosLoyaltyCardLogs = Nothing

            Try
                'Return the requested row
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs] " & _
                        "WHERE [CardLogID] = @CardLogID"
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60
                    ' Sent as uniqueidentifier, inferred from the Guid.
                    cmdToExecute.Parameters.AddWithValue("@CardLogID", guidCardLogID)

                    'Create the DataAdapter & DataTable
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        Using dtReturn As New clsDtPosLoyaltyCardLogs
                            'Fill the DataTable.
                            daToExecute.Fill(dtReturn)
                            If dtReturn.Rows.Count > 0 Then
                                drReturn = DirectCast(dtReturn.Rows(0), clsDrPosLoyaltyCardLogs)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

    'Routine to return a strong DataTable component
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction) As clsDtPosLoyaltyCardLogs
        ' Returns every row in a new typed table, or an empty table, not Nothing, when there
        ' are none.
        Using otiTracer As New modPerformance.TraceObject
            Dim dtReturn As clsDtPosLoyaltyCardLogs

            Try
                'Return all rows
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs]"
                ' The same transaction rule applies as in GetDataRow.
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    'Create the DataAdapter & DataTable
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        dtReturn = New clsDtPosLoyaltyCardLogs

                        'Fill the DataTable.
                        daToExecute.Fill(dtReturn)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dtReturn
        End Using
    End Function

    'Routine to return a strong DataTable component
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosLoyaltyCardLogs
        ' Same as GetDataTable with a validated ORDER BY appended.
        Using otiTracer As New modPerformance.TraceObject
            Dim dtReturn As clsDtPosLoyaltyCardLogs

            Try
                ' Validated before the SQL text is built, using the same character rule as the
                ' other sort methods.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                'Return all rows sorted
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], " & _
                        "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                        "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                        "FROM [PosLoyaltyCardLogs]" & _
                        " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' The command must carry the connection's pending transaction, or Nothing when
                ' there is none.
                Using cmdToExecute As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 60

                    'Create the DataAdapter & DataTable
                    Using daToExecute As New SqlDataAdapter(cmdToExecute)
                        dtReturn = New clsDtPosLoyaltyCardLogs

                        'Fill the DataTable.
                        daToExecute.Fill(dtReturn)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                otiTracer.Exception(ex)
                Throw
            Catch ex As Exception
                otiTracer.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: " & _
                    "Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dtReturn
        End Using
    End Function

#End Region

#End Region

End Class
