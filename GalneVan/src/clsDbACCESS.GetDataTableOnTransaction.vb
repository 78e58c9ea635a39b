' Reads rows of the ACCESS table (fldAccessID, fldAccessDescription, fldAccessActive) through a
' connection and transaction that the caller supplies. The results come back as a clsDtACCESS
' table or a clsDsACCESS set. Each method builds one SELECT text and may add a WHERE clause,
' formed either from the names of the SqlParameter objects passed or from a single fldAccessID
' value, and an ORDER BY clause that CheckOrderBy validates first. A SqlDataAdapter then fills the
' result under a five-second command timeout. Every failure inside a method's Try is logged on a
' TraceObject and rethrown as an ApplicationException wrapping the cause, except a thread abort,
' which is logged and rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbACCESS
#Region "Data Access - Select"
#Region "Datatable"
#Region "Get"

    ''' <summary>
    ''' Returns all ACCESS rows, sorted by the caller's order text, with no filter. The order text
    ''' is checked before the SQL is built, so a rejected order throws before any command exists.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtACCESS
        ' The trace object spans the whole call and is disposed only after the catch blocks have
        ' logged to it, so the exception record is written before disposal.
        Using logTraceObj As New TraceObject

            Try
                ' CheckOrderBy runs inside the Try, so its own ApplicationException is logged and
                ' then wrapped again by the general handler below. The caller sees the prefixed
                ' message with the check's message inside it.
                CheckOrderBy(strOrderBy)

                ' The order text is concatenated as given. For example, "fldAccessDescription
                ' DESC" produces "... FROM [ACCESS] ORDER BY fldAccessDescription DESC".
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] ORDER BY " & strOrderBy

                ' The transaction must belong to scConnection. SqlClient refuses a command whose
                ' transaction belongs to another connection, and it also refuses a command with no
                ' transaction while its connection has one pending.
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is in seconds. A query that runs longer raises a SqlException,
                    ' which is logged and wrapped like any other failure.
                    Cmd.CommandTimeout = 5

                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        ' The result is assigned to the function name and is returned when the
                        ' Using blocks close. On any exception the method throws instead of
                        ' returning a partly filled table.
                        GetDataTableSort = New clsDtACCESS()
                        ' Fill adds the selected columns to the typed table by matching column
                        ' names and appends one row per result row. An empty result leaves an
                        ' empty table, not an error.
                        DA.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' The thread-abort handler sits before the general handler so that an abort is
                ' logged but not turned into an ApplicationException.
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                ' Wrapping keeps the original exception as InnerException and copies its message
                ' into the new one, so callers can still inspect the SqlException.
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Filters by equality, one condition per parameter. The column is named by the parameter name
    ''' without its '@'. With no parameters it returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtACCESS
        Using logTraceObj As New TraceObject

            Try
                Dim asWHERE As New List(Of String)

                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each spParam As SqlParameter In aspParams
                    ' This check is inside the Try, so a bad name reaches the caller wrapped, with
                    ' the table-access prefix in front of this message.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips '@' from both ends, so "@fldAccessActive" yields
                    ' "[fldAccessActive] = @fldAccessActive". The name goes into the SQL text as
                    ' written, so it must be a plain column name. A DBNull.Value parameter
                    ' produces "= NULL", which under the default ANSI_NULLS setting matches no
                    ' row.
                    asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)  'Example WHERE: [User] = @User AND [Password] = @Password
                Next
                ' The conditions are joined with AND. Two parameters, @fldAccessID and
                ' @fldAccessActive, give "WHERE [fldAccessID] = @fldAccessID AND [fldAccessActive]
                ' = @fldAccessActive". Zero parameters add no WHERE at all.
                If asWHERE.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asWHERE.ToArray, " AND ")
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    ' The same parameter objects whose names built the text are bound here, so
                    ' every placeholder has a value. A SqlParameter already held by another
                    ' command's collection makes AddRange throw, so each call needs fresh
                    ' parameter objects.
                    Cmd.Parameters.AddRange(aspParams)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataTable = New clsDtACCESS()
                        ' Rows are filled into a new typed table each call; nothing is cached
                        ' between calls.
                        DA.Fill(GetDataTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Combines the equality filter with a sort. The WHERE clause is built first because SQL
    ''' requires it to come before ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtACCESS
        Using logTraceObj As New TraceObject

            Try
                Dim asWHERE As New List(Of String)

                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)  'Example WHERE: [User] = @User AND [Password] = @Password
                Next
                If asWHERE.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asWHERE.ToArray, " AND ")
                ' The order is checked only after the WHERE loop, so a parameter name without '@'
                ' is reported ahead of an invalid order text.
                CheckOrderBy(strOrderBy)
                ' With one parameter @fldAccessActive and order "fldAccessID DESC", the text
                ' becomes "... WHERE [fldAccessActive] = @fldAccessActive ORDER BY fldAccessID
                ' DESC".
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    Cmd.Parameters.AddRange(aspParams)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataTableSort = New clsDtACCESS()
                        DA.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Like the equality filter, except that string-valued parameters are matched with LIKE. The
    ''' caller supplies any wildcards inside the value itself.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtACCESS
        Using logTraceObj As New TraceObject

            Try
                Dim asWHERE As New List(Of String)

                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The operator is chosen by the runtime type of Value. "Adm%" becomes
                    ' "[fldAccessDescription] LIKE @fldAccessDescription" and matches descriptions
                    ' starting with Adm. A string without wildcards behaves like equality, except
                    ' that _ and [ ] still act as pattern characters.
                    If TypeOf spParam.Value Is String Then
                        asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName) 'Example WHERE: [User] LIKE @User
                    Else
                        ' Numbers, booleans, DBNull.Value and any other non-string values fall
                        ' back to exact equality.
                        asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWHERE.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asWHERE.ToArray, " AND ")
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    Cmd.Parameters.AddRange(aspParams)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataTableLike = New clsDtACCESS()
                        DA.Fill(GetDataTableLike)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' The LIKE filter followed by a checked ORDER BY, returned as a table.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtACCESS
        Using logTraceObj As New TraceObject

            Try
                Dim asWHERE As New List(Of String)

                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName) 'Example WHERE: [User] LIKE @User
                    Else
                        asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWHERE.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asWHERE.ToArray, " AND ")
                ' The order is validated after the WHERE loop, so the parameter-name check has
                ' already passed by this point.
                CheckOrderBy(strOrderBy)
                ' For example, "[fldAccessID] ASC" gives "... WHERE [fldAccessDescription] LIKE
                ' @fldAccessDescription ORDER BY [fldAccessID] ASC".
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    Cmd.Parameters.AddRange(aspParams)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataTableLikeSort = New clsDtACCESS()
                        DA.Fill(GetDataTableLikeSort)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region
#Region "484"

    ''' <summary>
    ''' Returns the rows whose fldAccessID equals the given value. An unmatched id yields an empty
    ''' table rather than an error.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldAccessID As Long) As clsDtACCESS
        Using logTraceObj As New TraceObject

            Try
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the Long, so the parameter is sent as
                    ' bigint.
                    Cmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataTable = New clsDtACCESS()
                        DA.Fill(GetDataTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' The same id lookup, with the order text checked first and appended after the WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldAccessID As Long) As clsDtACCESS
        Using logTraceObj As New TraceObject

            Try
                CheckOrderBy(strOrderBy)
                ' With id 7 and order "fldAccessDescription", the server runs "... WHERE
                ' [fldAccessID] = @fldAccessID ORDER BY fldAccessDescription", with @fldAccessID
                ' bound to 7.
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID ORDER BY " & strOrderBy
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    Cmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataTableSort = New clsDtACCESS()
                        DA.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region
#End Region
#Region "Dataset"
#Region "Get"

    ''' <summary>
    ''' Returns every ACCESS row inside a new clsDsACCESS rather than a bare table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsACCESS
        Using logTraceObj As New TraceObject

            Try

                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5

                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataSet = New clsDsACCESS()
                        ' Passing "ACCESS" makes Fill load the results into the set's DataTable
                        ' with that name. If the set has no table of that name, Fill creates one.
                        DA.Fill(GetDataSet, "ACCESS")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                ' Set-returning methods use their own message prefix, which lets a log distinguish
                ' them from the table-returning methods.
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Returns all rows sorted by the checked order text, loaded into the ACCESS table of a new
    ''' set.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsACCESS
        Using logTraceObj As New TraceObject

            Try
                CheckOrderBy(strOrderBy)

                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] ORDER BY " & strOrderBy

                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5

                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataSetSort = New clsDsACCESS()
                        ' The rows go into the ACCESS table of the set, just as in the unsorted
                        ' version.
                        DA.Fill(GetDataSetSort, "ACCESS")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' The set counterpart of the equality filter, with the same rules: each name needs a leading
    ''' '@', names act as column names, and conditions are joined with AND.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsACCESS
        Using logTraceObj As New TraceObject
            Try
                Dim asWHERE As New List(Of String)

                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)  'Example WHERE: [User] = @User AND [Password] = @Password
                Next
                ' Zero parameters leave the SELECT unfiltered, so an empty ParamArray returns the
                ' full table in the set.
                If asWHERE.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asWHERE.ToArray, " AND ")
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    ' The parameters are bound after the text is complete, so the placeholder
                    ' names in the text and in the collection are the same strings.
                    Cmd.Parameters.AddRange(aspParams)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataSet = New clsDsACCESS()
                        DA.Fill(GetDataSet, "ACCESS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Equality filter plus checked sort, returned as a set.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsACCESS
        Using logTraceObj As New TraceObject
            Try
                Dim asWHERE As New List(Of String)

                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)  'Example WHERE: [User] = @User AND [Password] = @Password
                Next
                If asWHERE.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asWHERE.ToArray, " AND ")
                ' CheckOrderBy throws inside the Try, so an invalid order reaches the caller as a
                ' wrapped ApplicationException.
                CheckOrderBy(strOrderBy)
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    Cmd.Parameters.AddRange(aspParams)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataSetSort = New clsDsACCESS()
                        DA.Fill(GetDataSetSort, "ACCESS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The LIKE filter, returned as a set. Only parameters whose value is a String use LIKE.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsACCESS
        Using logTraceObj As New TraceObject

            Try
                Dim asWHERE As New List(Of String)

                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A String value means LIKE even when it holds no wildcard. For example,
                    ' "Admin" then matches only "Admin", apart from case rules set by the column's
                    ' collation.
                    If TypeOf spParam.Value Is String Then
                        asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName) 'Example WHERE: [User] LIKE @User
                    Else
                        asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWHERE.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asWHERE.ToArray, " AND ")
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    Cmd.Parameters.AddRange(aspParams)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataSetLike = New clsDsACCESS()
                        DA.Fill(GetDataSetLike, "ACCESS")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' The LIKE filter plus a checked ORDER BY, returned as a set.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsACCESS
        Using logTraceObj As New TraceObject

            Try
                Dim asWHERE As New List(Of String)

                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName) 'Example WHERE: [User] LIKE @User
                    Else
                        asWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWHERE.Count > 0 Then strSQL = strSQL & " WHERE " & Join(asWHERE.ToArray, " AND ")
                ' The WHERE text is fixed before the order is checked, so a failure here leaves no
                ' command created and nothing sent to the server.
                CheckOrderBy(strOrderBy)
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    Cmd.Parameters.AddRange(aspParams)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataSetLikeSort = New clsDsACCESS()
                        DA.Fill(GetDataSetLikeSort, "ACCESS")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region
#Region "484"
    ''' <summary>
    ''' Looks up rows by fldAccessID and returns them in a new set. No match gives an ACCESS table
    ''' with no rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldAccessID As Long) As clsDsACCESS
        Using logTraceObj As New TraceObject

            Try
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"
                Using Cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    Cmd.CommandTimeout = 5
                    ' The id is always bound as a parameter, so no value text enters the SQL.
                    Cmd.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        GetDataSet = New clsDsACCESS()
                        ' The rows land in the set's table named ACCESS, matching the other
                        ' set-returning methods.
                        DA.Fill(GetDataSet, "ACCESS")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                logTraceObj.Exception(ex)
                Throw 'Not real error - used to kill thread
            Catch ex As Exception
                logTraceObj.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using
    End Function

#End Region
#End Region
#End Region

    'One ORDER BY item: a column name, optionally bracketed or table-qualified, with optional ASC or DESC
    Private Const ORDER_ITEM As String = "(?:(?:\w+|\[\w+\])\.)?(?:\w+|\[\w+\])(?:\s+(?:ASC|DESC))?"

    'Rejects ORDER BY text that could end the statement or start a comment or string
    Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)
        ' A Nothing order skips both checks. Callers then append " ORDER BY " with nothing after
        ' it, so they must always pass at least one sort item.
        If strOrderBy Is Nothing Then Exit Sub
        ' These four substrings are rejected, and beyond that only column names, commas and
        ' ASC/DESC pass through as written, so the text must name columns that ACCESS has.
        If strOrderBy.Contains(";") OrElse strOrderBy.Contains("'") OrElse strOrderBy.Contains("--") OrElse strOrderBy.Contains("/*") Then
            ' Any of the four substrings rejects the whole text, even when it appears inside
            ' brackets.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The pattern is anchored at both ends, and the whole item list is optional.
        ' "[fldAccessID] desc, fldAccessDescription" passes, and so do "1" and
        ' "ACCESS.fldAccessID". "fldAccessID DESC NULLS" fails because DESC may be followed only
        ' by a comma or whitespace. Empty or all-space text also passes.
        If Not Regex.IsMatch(strOrderBy, "^\s*(?:" & ORDER_ITEM & "(?:\s*,\s*" & ORDER_ITEM & ")*)?\s*$", RegexOptions.IgnoreCase) Then
            ' Anything the pattern does not match, such as a function call or parentheses, fails
            ' here even though none of the four forbidden substrings appears.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
    End Sub
End Class
