' Reads rows of the PRODUCTTYPE table, either into the typed dataset clsDsPRODUCTTYPE or as a
' single typed row clsDrPRODUCTTYPE. The parameter-array methods turn each SqlParameter's name
' into a column test and join the tests with AND. Each test is an exact "=" match, or a LIKE for
' string values in the Like variants, and the parameters themselves are then bound to the command.
' The Sort variants add an ORDER BY only after the text passes g_strOrderByListPattern. The
' dataset methods open and close their own connection from g_strConnectionString, while the
' GetDataRow methods run on a connection the caller supplies and keep only the first row. Every
' method gives the query five seconds and reports failures to a TraceObject, rethrowing them
' wrapped in an ApplicationException, except thread aborts, which pass through unchanged.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPRODUCTTYPE

#Region " Select Functions "

    '----------------------------------------------------------------------------------------------------
    ' Get a dataset from db
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        ' Filters PRODUCTTYPE by exact matches built from the given parameters and returns the
        ' filled dataset; called with no parameters it returns the whole table. The Using block
        ' disposes the TraceObject on every exit path, including the rethrows below.
        Using tdbTrace As New TraceObject()
            ' Stays unassigned until the fill step creates it; the Return below is reached only
            ' when the Try ran to its end, because both Catch blocks rethrow.
            Dim dsPRODUCTTYPE As clsDsPRODUCTTYPE
            Try
                Dim astrWhere As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE]"
                ' Each parameter name supplies both the column and the placeholder; only the value
                ' is bound, while the column name is written into the SQL text. Passing Nothing
                ' explicitly instead of an empty list fails here, and the general Catch wraps that
                ' failure.
                For Each spParam In aspParams
                    ' A name without the '@' is rejected before any SQL runs. The exception thrown
                    ' here is caught by the general Catch below, so the caller sees it wrapped,
                    ' e.g. "clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table
                    ' "PRODUCTTYPE": Parameter name missing leading '@'. Parameter:
                    ' fldProductTypeActive".
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name to get the column, so
                    ' "@fldProductTypeActive" yields "[fldProductTypeActive] =
                    ' @fldProductTypeActive".
                    astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    ' Every test must hold: two parameters give "WHERE [fldProductTypeActive] =
                    ' @fldProductTypeActive AND [fldProductTypeOrder] = @fldProductTypeOrder".
                    ' Without parameters no WHERE is added and every row is read.
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If

                ' Each call opens its own connection; the nested Using blocks close and dispose
                ' the connection, command and adapter even when the fill throws.
                Using scnDatabase As New SqlConnection(g_strConnectionString)
                    scnDatabase.Open()
                    Using cmdSelect As New SqlCommand(strSQL, scnDatabase)
                        ' Five seconds; a slower query raises a SqlException, which the general
                        ' Catch wraps like any other failure.
                        cmdSelect.CommandTimeout = 5
                        ' The same parameter objects that produced the WHERE text are bound here,
                        ' so every placeholder written above has a matching parameter.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            dsPRODUCTTYPE = New clsDsPRODUCTTYPE
                            ' Rows go into the dataset table named "PRODUCTTYPE"; Fill creates a
                            ' table of that name if the dataset has none. No matching rows gives
                            ' an empty table, not Nothing.
                            daAdapter.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        End Using
                    End Using
                    scnDatabase.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                ' Wraps every other failure, including the ApplicationExceptions thrown inside the
                ' Try, by prefixing the method name and table to the original message and keeping
                ' the original as InnerException.
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dsPRODUCTTYPE
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a dataset from db
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        ' Same exact-match filter as GetDataSet, with strOrderBy appended as the ORDER BY clause
        ' once it passes the check.
        Using tdbTrace As New TraceObject()
            Dim dsPRODUCTTYPE As clsDsPRODUCTTYPE
            Try
                Dim astrWhere As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                ' The sort text is spliced into the SQL rather than bound, so only a
                ' comma-separated list of column names, each plain or bracketed, optionally dotted
                ' and followed by ASC or DESC, passes. For example,
                ' "[fldProductTypeOrder] DESC, fldProductTypeDescription" is accepted, while text
                ' with quotes, semicolons, dashes, parentheses or further words is rejected. The Nothing test
                ' keeps Regex.IsMatch from receiving a null input.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The check runs after the WHERE text is built but before any connection is
                    ' opened, so a rejected sort never reaches the database; the general Catch
                    ' wraps this exception too.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
                ' Nothing skips both the check and the sort. An empty string that gets past the
                ' check adds no ORDER BY. For example, "fldProductTypeOrder DESC" with
                ' "@fldProductTypeActive" gives "... FROM [PRODUCTTYPE] WHERE
                ' [fldProductTypeActive] = @fldProductTypeActive ORDER BY fldProductTypeOrder
                ' DESC".
                If Not String.IsNullOrEmpty(strOrderBy) Then
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scnDatabase As New SqlConnection(g_strConnectionString)
                    scnDatabase.Open()
                    Using cmdSelect As New SqlCommand(strSQL, scnDatabase)
                        cmdSelect.CommandTimeout = 5
                        ' Bound after the sort check, so a rejected sort leaves the parameters
                        ' unattached to any command.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            dsPRODUCTTYPE = New clsDsPRODUCTTYPE
                            daAdapter.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        End Using
                    End Using
                    scnDatabase.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dsPRODUCTTYPE
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a dataset from db with LIKE queries.
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        ' Builds the same AND-joined filter as GetDataSet, except that string values are compared
        ' with LIKE, so any wildcards must be part of the value the caller supplies.
        Using tdbTrace As New TraceObject()
            Dim dsPRODUCTTYPE As clsDsPRODUCTTYPE
            Try
                Dim astrWhere As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' DbType. A String such as "Fit%" gives "[fldProductTypeDescription] LIKE
                    ' @fldProductTypeDescription" and matches descriptions beginning with "Fit".
                    ' An Integer, Boolean, DBNull or Nothing value falls through to "=".
                    If TypeOf spParam.Value Is String Then
                        astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    ' Mixed parameters still join with AND, e.g. "[fldProductTypeDescription] LIKE
                    ' @fldProductTypeDescription AND [fldProductTypeActive] =
                    ' @fldProductTypeActive".
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If

                Using scnDatabase As New SqlConnection(g_strConnectionString)
                    scnDatabase.Open()
                    Using cmdSelect As New SqlCommand(strSQL, scnDatabase)
                        cmdSelect.CommandTimeout = 5
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            ' Created inside the innermost block so that the Return below sees a
                            ' dataset only when the fill step has been reached.
                            dsPRODUCTTYPE = New clsDsPRODUCTTYPE
                            daAdapter.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        End Using
                    End Using
                    scnDatabase.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dsPRODUCTTYPE
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a dataset from db with LIKE queries.
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        ' Combines the filter of GetDataSetLike with the checked ORDER BY of GetDataSetSort. The
        ' WHERE text is built first, then the sort text is checked and appended.
        Using tdbTrace As New TraceObject()
            Dim dsPRODUCTTYPE As clsDsPRODUCTTYPE
            Try
                Dim astrWhere As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same String test as in GetDataSetLike; a value passed as a string, such as
                    ' "3", therefore uses LIKE even if the column holds numbers.
                    If TypeOf spParam.Value Is String Then
                        astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                ' Same check as in GetDataSetSort; the sort text is spliced, not bound.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
                ' For example, strOrderBy "fldProductTypeDescription" with
                ' "@fldProductTypeDescription" set to "A%" gives "... WHERE
                ' [fldProductTypeDescription] LIKE @fldProductTypeDescription ORDER BY
                ' fldProductTypeDescription".
                If Not String.IsNullOrEmpty(strOrderBy) Then
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scnDatabase As New SqlConnection(g_strConnectionString)
                    scnDatabase.Open()
                    Using cmdSelect As New SqlCommand(strSQL, scnDatabase)
                        cmdSelect.CommandTimeout = 5
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            dsPRODUCTTYPE = New clsDsPRODUCTTYPE
                            daAdapter.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        End Using
                    End Using
                    scnDatabase.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dsPRODUCTTYPE
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a dataset from db
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal intfldProductTypeID As Integer) As clsDsPRODUCTTYPE
        ' Reads the rows whose fldProductTypeID equals the given number. The SQL text is fixed, so
        ' only the bound value varies, and the dataset comes back empty when no row has that ID.
        Using tdbTrace As New TraceObject()
            Dim dsPRODUCTTYPE As clsDsPRODUCTTYPE
            Try
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE] " & _
                    "WHERE [fldProductTypeID] = @fldProductTypeID"
                Using scnDatabase As New SqlConnection(g_strConnectionString)
                    scnDatabase.Open()
                    Using cmdSelect As New SqlCommand(strSQL, scnDatabase)
                        cmdSelect.CommandTimeout = 5
                        ' AddWithValue infers the parameter type from the Integer argument; the
                        ' name must match the placeholder in the fixed text above.
                        cmdSelect.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            dsPRODUCTTYPE = New clsDsPRODUCTTYPE
                            daAdapter.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        End Using
                    End Using
                    scnDatabase.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dsPRODUCTTYPE
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a dataset from db
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal intfldProductTypeID As Integer) As clsDsPRODUCTTYPE
        Using tdbTrace As New TraceObject()
            Dim dsPRODUCTTYPE As clsDsPRODUCTTYPE
            Try
                ' Unlike the parameter-array overload, this check runs before the SQL text is
                ' built. Nothing skips it, and a rejected value is wrapped by the general Catch.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE] " & _
                    "WHERE [fldProductTypeID] = @fldProductTypeID"
                If Not String.IsNullOrEmpty(strOrderBy) Then
                    ' For example, strOrderBy "fldProductTypeOrder DESC" gives "... WHERE
                    ' [fldProductTypeID] = @fldProductTypeID ORDER BY fldProductTypeOrder DESC".
                    strSQL &= " ORDER BY " & strOrderBy
                End If
                Using scnDatabase As New SqlConnection(g_strConnectionString)
                    scnDatabase.Open()
                    Using cmdSelect As New SqlCommand(strSQL, scnDatabase)
                        cmdSelect.CommandTimeout = 5
                        cmdSelect.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            dsPRODUCTTYPE = New clsDsPRODUCTTYPE
                            daAdapter.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        End Using
                    End Using
                    scnDatabase.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dsPRODUCTTYPE
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a dataset from db
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetRecord(ByVal intfldProductTypeID As Integer) As clsDsPRODUCTTYPE
        ' Runs the same query and fill as GetDataSet(Integer) and returns the whole dataset, not a
        ' single row; only the method name in the error message differs.
        Using tdbTrace As New TraceObject()
            Dim dsPRODUCTTYPE As clsDsPRODUCTTYPE
            Try
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE] " & _
                    "WHERE [fldProductTypeID] = @fldProductTypeID"
                Using scnDatabase As New SqlConnection(g_strConnectionString)
                    scnDatabase.Open()
                    Using cmdSelect As New SqlCommand(strSQL, scnDatabase)
                        cmdSelect.CommandTimeout = 5
                        ' The ID is bound as a value, never written into the SQL text.
                        cmdSelect.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            dsPRODUCTTYPE = New clsDsPRODUCTTYPE
                            daAdapter.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        End Using
                    End Using
                    scnDatabase.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetRecord: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dsPRODUCTTYPE
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a dataset from db
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        ' Same exact-match filter and result as the parameter-array GetDataSet, so the dataset can
        ' hold any number of rows, including none; only the error prefix differs.
        Using tdbTrace As New TraceObject()
            Dim dsPRODUCTTYPE As clsDsPRODUCTTYPE
            Try
                Dim astrWhere As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same derivation as in GetDataSet: "@fldProductTypeOrder" becomes
                    ' "[fldProductTypeOrder] = @fldProductTypeOrder".
                    astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If

                Using scnDatabase As New SqlConnection(g_strConnectionString)
                    scnDatabase.Open()
                    Using cmdSelect As New SqlCommand(strSQL, scnDatabase)
                        cmdSelect.CommandTimeout = 5
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            dsPRODUCTTYPE = New clsDsPRODUCTTYPE
                            daAdapter.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        End Using
                    End Using
                    scnDatabase.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetRecord: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dsPRODUCTTYPE
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a dataset from db with LIKE queries
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
        ' Same filter and result as GetDataSetLike: LIKE for string values, "=" for others, all
        ' joined with AND; only the error prefix differs.
        Using tdbTrace As New TraceObject()
            Dim dsPRODUCTTYPE As clsDsPRODUCTTYPE
            Try
                Dim astrWhere As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A value of "%" matches every non-null value in that column, so the result
                    ' can be the whole table.
                    If TypeOf spParam.Value Is String Then
                        astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If

                Using scnDatabase As New SqlConnection(g_strConnectionString)
                    scnDatabase.Open()
                    Using cmdSelect As New SqlCommand(strSQL, scnDatabase)
                        cmdSelect.CommandTimeout = 5
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdSelect)
                            dsPRODUCTTYPE = New clsDsPRODUCTTYPE
                            daAdapter.Fill(dsPRODUCTTYPE, "PRODUCTTYPE")
                        End Using
                    End Using
                    scnDatabase.Close()
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetRecord: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dsPRODUCTTYPE
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a datarow from db
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPRODUCTTYPE
        ' Reads the whole table on the caller's connection and returns only its first row, or
        ' Nothing when the table is empty. Without an ORDER BY, which row comes first is up to the
        ' server.
        Using tdbTrace As New TraceObject()
            ' Initialised to Nothing, and that stays the result when the fill returns no rows.
            Dim dtrRow As clsDrPRODUCTTYPE = Nothing
            Try
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE]"

                ' The method neither opens nor closes the caller's connection itself.
                ' SqlDataAdapter.Fill opens a closed connection and closes it again, and leaves an
                ' already open one open.
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                            ' Filled without a table name, straight into the typed table, whose
                            ' rows the DirectCast below expects to be clsDrPRODUCTTYPE. Any other
                            ' row type throws InvalidCastException, which the general Catch wraps.
                            daAdapter.Fill(dtPRODUCTTYPE)
                            If dtPRODUCTTYPE.Rows.Count > 0 Then
                                ' Only Rows(0) is kept; any further rows are dropped along with
                                ' the table.
                                dtrRow = DirectCast(dtPRODUCTTYPE.Rows(0), clsDrPRODUCTTYPE)
                            End If
                        End Using
                    End Using
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dtrRow
        End Using
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a datarow from db
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDrPRODUCTTYPE

        ' Applies the exact-match filter of GetDataSet on the caller's connection and returns the
        ' first matching row or Nothing. A filter that matches several rows still yields only one,
        ' chosen by server order.
        Using tdbTrace As New TraceObject()
            Dim dtrRow As clsDrPRODUCTTYPE = Nothing
            Try
                Dim astrWhere As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name comes from the parameter name with '@' trimmed from both
                    ' ends, e.g. "@fldProductTypeID" gives "[fldProductTypeID] =
                    ' @fldProductTypeID".
                    astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 5
                    ' The parameters are bound to a command on the caller's connection; as with
                    ' the other methods, only values travel as parameters.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                            daAdapter.Fill(dtPRODUCTTYPE)
                            ' An empty result leaves dtrRow as Nothing, so callers must test for
                            ' Nothing rather than expect an exception.
                            If dtPRODUCTTYPE.Rows.Count > 0 Then
                                dtrRow = DirectCast(dtPRODUCTTYPE.Rows(0), clsDrPRODUCTTYPE)
                            End If
                        End Using
                    End Using
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dtrRow
        End Using

    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get a datarow from db with LIKE queries
    '----------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDrPRODUCTTYPE
        ' Uses the LIKE filter of GetDataSetLike on the caller's connection and returns the first
        ' matching row, or Nothing when none match.
        Using tdbTrace As New TraceObject()
            Dim dtrRow As clsDrPRODUCTTYPE = Nothing
            Try
                Dim astrWhere As New List(Of String)
                Dim spParam As SqlParameter
                Dim strSQL As String = _
                    "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                    "FROM [PRODUCTTYPE]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, "@fldProductTypeDescription" = "%Van%" gives
                    ' "[fldProductTypeDescription] LIKE @fldProductTypeDescription", while
                    ' "@fldProductTypeIsSubOp" = True gives "[fldProductTypeIsSubOp] =
                    ' @fldProductTypeIsSubOp".
                    If TypeOf spParam.Value Is String Then
                        astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtPRODUCTTYPE As New clsDtPRODUCTTYPE
                            daAdapter.Fill(dtPRODUCTTYPE)
                            If dtPRODUCTTYPE.Rows.Count > 0 Then
                                ' A wide pattern can match many rows; only the first in server
                                ' order is returned.
                                dtrRow = DirectCast(dtPRODUCTTYPE.Rows(0), clsDrPRODUCTTYPE)
                            End If
                        End Using
                    End Using
                End Using
            Catch tae As Threading.ThreadAbortException
                tdbTrace.Exception(tae)
                Throw
            Catch ex As Exception
                tdbTrace.Exception(ex)
                ' Shares the GetDataRow prefix, keeps the original exception as InnerException,
                ' and passes any ThreadAbortException through unwrapped via the Catch above.
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
            End Try
            Return dtrRow
        End Using
    End Function

#End Region

End Class
