Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDiscountType

#Region "Get Record"

    ''' <summary>
    ''' Returns a strongly typed data set populated with the specified single record from table "dbo.DiscountType"
    ''' </summary>
    ''' <param name="scConnection">Connection to use when loading the data</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Long) As clsDsDiscountType
        ' The timer is disposed however the method leaves, by return or by throw, so it spans the
        ' whole query, failures included. This overload takes no transaction, so the connection
        ' must not have a pending local transaction: SqlClient refuses to run a command without
        ' it.
        Using tmrTimer As New TraceObject()
            Try

                ' Specify SQL Statement to use for selecting rows from this table
                Const strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]" & _
                " WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection)
                    ' Sixty seconds, twice the SqlCommand default of 30. A slower query ends in a
                    ' timeout SqlException, which the general handler below wraps.
                    scmCommand.CommandTimeout = 60
                    ' Add parameters for primary key.
                    scmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                    ' Apply a dedicated DataAdapter for full controll
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Initialize Data Set
                        GetDataSet = New clsDsDiscountType()

                        ' Execute the SELECT statement.
                        sdpDataAdapter.Fill(GetDataSet, "DiscountType")
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                ' This handler sits ahead of the general one, so a thread abort is marked on the
                ' timer and rethrown unchanged rather than wrapped in an ApplicationException.
                tmrTimer.Exception(exError)
                Throw

            Catch exError As Exception
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                ' The original exception stays available as InnerException. Its message is
                ' appended after the method and table prefix.
                Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' This runs the same single-id query as GetDataSet, with strOrderBy appended after ORDER BY
    ''' exactly as given. It must be a list of DiscountType columns, such as
    ''' "[fldDiscountTypeDescription] DESC".
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Long) As clsDsDiscountType
        Using tmrTimer As New TraceObject()
            Try

                ' Specify SQL Statement to use for selecting rows from this table
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]" & _
                " WHERE [fldDiscountTypeID] = @fldDiscountTypeID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection)
                    ' Same 60-second limit as the other queries in this class.
                    scmCommand.CommandTimeout = 60
                    ' Add parameters for primary key.
                    scmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                    ' Apply a dedicated DataAdapter for full controll
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Initialize Data Set
                        GetDataSetSort = New clsDsDiscountType()

                        ' Execute the SELECT statement.
                        sdpDataAdapter.Fill(GetDataSetSort, "DiscountType")
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError)
                Throw

            Catch exError As Exception
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns a strongly typed data set populated with the specified single record from table "dbo.DiscountType"
    ''' </summary>
    ''' <param name="scConnection">Connection to use when loading the data</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Long) As clsDsDiscountType
        ' Same query and result as GetDataSet; only the error message prefix differs. Fill targets
        ' the data set's table named "DiscountType". Under any other name, the rows would go into
        ' a new untyped table instead.
        Using tmrTimer As New TraceObject
            Try

                ' Specify SQL Statement to use for selecting rows from this table
                Const strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]" & _
                    " WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' Add parameters for primary key.
                    scmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                    ' Apply a dedicated DataAdapter for full controll
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Initialize Data Set
                        GetRecord = New clsDsDiscountType()

                        ' Execute the SELECT statement.
                        sdpDataAdapter.Fill(GetRecord, "DiscountType")
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError)
                Throw

            Catch exError As Exception
                tmrTimer.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.GetRecord: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns a strongly typed data set populated with the specified record[s] from table "dbo.DiscountType"
    ''' </summary>
    ''' <param name="scConnection">Connection to use when loading the data</param>
    ''' <param name="aspParams">List of SqlParameter descendants to use when loading the data.  Parameter names must match and be prefixed with an @ symbol.</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountType
        ' Pass new SqlParameter objects on each call. AddRange puts them into this command's
        ' collection, and SqlClient rejects a parameter that already belongs to another
        ' collection.
        Using tmrTimer As New TraceObject
            Try
                Dim astrWhere As New List(Of String)

                ' Specify SQL Statement to use for selecting rows from this table
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                ' Each parameter name doubles as the column name. For example,
                ' "@fldDiscountTypeActive" yields "[fldDiscountTypeActive] =
                ' @fldDiscountTypeActive". A name that is not a DiscountType column fails at the
                ' server.
                For Each spParam As SqlParameter In aspParams
                    ' A name without the leading '@' is rejected before any SQL runs. The
                    ' ApplicationException raised here is caught by the general handler below and
                    ' wrapped a second time.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim strips '@' from both ends of the name, not only the leading one.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Filters are joined with AND, so a row must match every parameter. Two parameters
                ' give " WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive AND
                ' [DiscountTypeManagerOnly] = @DiscountTypeManagerOnly". With no parameters, the
                ' WHERE clause is left out and every row is returned.
                If astrWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' Add parameters
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Apply a dedicated DataAdapter for full controll
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Initialize Data Set
                        GetRecord = New clsDsDiscountType()

                        ' Execute the SELECT statement.
                        sdpDataAdapter.Fill(GetRecord, "DiscountType")
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError)
                Throw

            Catch exError As Exception
                tmrTimer.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.GetRecord: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a strongly typed data set populated with the specified record[s] from table "dbo.DiscountType"
    ''' </summary>
    ''' <param name="scConnection">Connection to use when loading the data</param>
    ''' <param name="aspParams">List of SqlParameter descendants to use when loading the data.  Parameter names must match and be prefixed with an @ symbol.</param>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountType
        ' Same rules as GetRecord with parameters, except that string values are matched with
        ' LIKE.
        Using tmrTimer As New TraceObject
            Try
                Dim astrWhere As New List(Of String)

                ' Specify SQL Statement to use for selecting rows from this table
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The caller supplies any wildcards. For example, "Staff%" matches every
                        ' value starting with Staff, while a string with no wildcard matches only
                        ' that text. Values of any other type, DBNull included, are compared with
                        ' '='.
                        If TypeOf spParam.Value Is String Then
                            astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                        Else
                            astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection)
                    scmCommand.CommandTimeout = 60
                    ' Add parameters
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Apply a dedicated DataAdapter for full controll
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Initialize Data Set
                        GetRecordLike = New clsDsDiscountType()

                        ' Execute the SELECT statement.
                        sdpDataAdapter.Fill(GetRecordLike, "DiscountType")
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError)
                Throw

            Catch exError As Exception
                tmrTimer.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.GetRecord: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Function

#End Region

#Region "Get DataRow"

    ''' <summary>
    ''' Returns the first data row from table "dbo.DiscountType" 
    ''' </summary>
    ''' <param name="scConnection">Connection to use when loading the data</param>
    ''' <param name="stTransaction">SqlTransaction instance to associate the SqlCommand with the select statement</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrDiscountType
        ' This reads every row of the table and keeps only the first. With no ORDER BY, the server
        ' decides which row comes first.
        Using tmrTimer As New TraceObject
            ' This stays Nothing when no row is returned, so callers must test for Nothing.
            Dim drDataRow As clsDrDiscountType = Nothing

            Try
                ' Specify SQL Statement to use for selecting rows from this table
                Const strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The command carries stTransaction. SqlClient requires that transaction when
                    ' the connection has a pending local transaction; Nothing is accepted when
                    ' there is none.
                    scmCommand.CommandTimeout = 60
                    ' Apply a dedicated DataAdapter for full controll
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Set up DataTable (to load only one row)
                        Using dtDataTable As New clsDtDiscountType()

                            ' Execute the SELECT statement.
                            sdpDataAdapter.Fill(dtDataTable)

                            ' Relay result
                            If dtDataTable.Rows.Count > 0 Then
                                drDataRow = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using


            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError)
                Throw

            Catch exError As Exception
                tmrTimer.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try

            ' Reached only when no exception occurred, because both handlers rethrow.
            Return drDataRow
        End Using
    End Function


    ''' <summary>
    ''' Returns the first data row from table "dbo.DiscountType" 
    ''' </summary>
    ''' <param name="scConnection">Connection to use when loading the data</param>
    ''' <param name="aspParams">List of SqlParameter descendants to use when loading the data.  Parameter names must match and be prefixed with an @ symbol.</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrDiscountType
        ' Returns the first row matching every filter, under the same name and '@' rules as
        ' GetRecord with parameters. With no parameters, it behaves like the overload above and
        ' returns the first row of the whole table.
        Using tmrTimer As New TraceObject
            Dim drDataRow As clsDrDiscountType = Nothing

            Try
                ' Pass new SqlParameter objects on each call, for the same collection rule as
                ' GetRecord.
                Dim astrWhere As New List(Of String)

                ' Specify SQL Statement to use for selecting rows from this table
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Add parameters
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Apply a dedicated DataAdapter for full controll
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Set up DataTable (to load only one row)
                        Using dtDataTable As New clsDtDiscountType()

                            ' Execute the SELECT statement.
                            sdpDataAdapter.Fill(dtDataTable)

                            ' Relay result
                            If dtDataTable.Rows.Count > 0 Then
                                drDataRow = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using


            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError)
                Throw

            Catch exError As Exception
                tmrTimer.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try

            ' Nothing when no row matched.
            Return drDataRow
        End Using
    End Function

    ''' <summary>
    ''' This works like GetDataRow with parameters, but string values are compared with LIKE.
    ''' Several rows can match; only the first, in the order the server returns them, is kept.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrDiscountType
        Using tmrTimer As New TraceObject
            Dim drDataRow As clsDrDiscountType = Nothing

            Try
                Dim astrWhere As New List(Of String)

                ' Specify SQL Statement to use for selecting rows from this table
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Only string values get LIKE; any other type, DBNull included, gets '='.
                        If TypeOf spParam.Value Is String Then
                            astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                        Else
                            astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Add parameters
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Apply a dedicated DataAdapter for full controll
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Set up DataTable (to load only one row)
                        Using dtDataTable As New clsDtDiscountType()

                            ' Execute the SELECT statement.
                            sdpDataAdapter.Fill(dtDataTable)

                            ' Relay result
                            If dtDataTable.Rows.Count > 0 Then
                                drDataRow = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using


            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError)
                Throw

            Catch exError As Exception
                tmrTimer.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try

            Return drDataRow
        End Using
    End Function


    ''' <summary>
    ''' Returns the row whose fldDiscountTypeID equals lngfldDiscountTypeID, or Nothing if there is
    ''' none.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountTypeID As Long) As clsDrDiscountType
        Using tmrTimer As New TraceObject
            Dim drDataRow As clsDrDiscountType = Nothing

            Try
                ' Specify SQL Statement to use for selecting rows from this table
                Const strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]" & _
                    " WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Add parameters for primary key.
                    scmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                    ' Apply a dedicated DataAdapter for full controll
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Set up DataTable (to load only one row)
                        Using dtDataTable As New clsDtDiscountType()

                            ' Execute the SELECT statement.
                            sdpDataAdapter.Fill(dtDataTable)

                            ' Relay result
                            If dtDataTable.Rows.Count > 0 Then
                                drDataRow = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using


            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError)
                Throw

            Catch exError As Exception
                tmrTimer.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try

            ' Nothing when no row has that id.
            Return drDataRow
        End Using
    End Function

#End Region

#Region "Get DataTable"

    ''' <summary>
    ''' Returns a strongly typed data table from "dbo.DiscountType" that contains all rows
    ''' </summary>
    ''' <param name="scConnection">Connection to use when loading the data</param>
    ''' <param name="stTransaction">SqlTransaction instance to associate the SqlCommand with the select statement</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtDiscountType
        ' Loads every row. An empty table yields an empty clsDtDiscountType, never Nothing. Fill
        ' opens a closed connection and closes it again; an open connection is left open.
        Using tmrTimer As New TraceObject
            Try
                ' Specify SQL Statement to use for selecting rows from this table
                Const strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Apply a dedicated DataAdapter for full control
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Initialize Data Table
                        GetDataTable = New clsDtDiscountType()

                        ' Execute the SELECT statement.
                        sdpDataAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw
            Catch exError As Exception
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' strOrderBy is appended after ORDER BY exactly as given. It must be a list of
    ''' DiscountType columns, optionally followed by ASC or DESC, or the query fails with a wrapped
    ''' syntax error.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtDiscountType
        Using tmrTimer As New TraceObject
            Try
                ' Specify SQL Statement to use for selecting rows from this table
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Apply a dedicated DataAdapter for full control
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Initialize Data Table
                        GetDataTableSort = New clsDtDiscountType()

                        ' Execute the SELECT statement.
                        sdpDataAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw
            Catch exError As Exception
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a strongly typed data table from "dbo.DiscountType" that contains 
    ''' record[s] returned based on variable filters.
    ''' </summary>
    ''' <param name="scConnection">Connection to use when loading the data</param>
    ''' <param name="stTransaction">SqlTransaction instance to associate the SqlCommand with the select statement</param>
    ''' <param name="aspParams">List of SqlParameter descendants to use when loading the data.  Parameter names must match and be prefixed with an @ symbol.</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        ' Exact-match filters joined with AND, under the same rules as GetRecord with parameters.
        ' With no parameters, this returns every row, like the two-argument overload.
        Using tmrTimer As New TraceObject
            Try
                Dim astrWhere As New List(Of String)

                ' Specify SQL Statement to use for selecting rows from this table
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Add parameters
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Apply a dedicated DataAdapter for full control
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Initialize Data Table
                        GetDataTable = New clsDtDiscountType()

                        ' Execute the SELECT statement.
                        sdpDataAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw
            Catch exError As Exception
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' This combines the exact-match filters of GetDataTable with parameters and the strOrderBy
    ''' rules of the two-argument GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        Using tmrTimer As New TraceObject
            Try
                Dim astrWhere As New List(Of String)

                ' Specify SQL Statement to use for selecting rows from this table
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' ORDER BY must follow the WHERE clause in T-SQL, so it is added only after the
                ' filters.
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Add parameters
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Apply a dedicated DataAdapter for full control
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Initialize Data Table
                        GetDataTableSort = New clsDtDiscountType()

                        ' Execute the SELECT statement.
                        sdpDataAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw
            Catch exError As Exception
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' String values are compared with LIKE using caller-supplied wildcards; all other values use
    ''' '='. Filters are joined with AND, and with no parameters every row is returned.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        Using tmrTimer As New TraceObject
            Try
                Dim astrWhere As New List(Of String)

                ' Specify SQL Statement to use for selecting rows from this table
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' A string without wildcards still matches only that exact text.
                        If TypeOf spParam.Value Is String Then
                            astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                        Else
                            astrWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' Apply a dedicated Command object for full control
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Add parameters
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Apply a dedicated DataAdapter for full control
                    Using sdpDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Initialize Data Table
                        GetDataTableLike = New clsDtDiscountType()

                        ' Execute the SELECT statement.
                        sdpDataAdapter.Fill(GetDataTableLike)
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw
            Catch exError As Exception
                tmrTimer.Exception(exError) 'Mark this timer with the exception
                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Function

#End Region

End Class
