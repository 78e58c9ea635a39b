' Reads rows of the PosSafeDrop table from SQL Server into the typed containers clsDtPosSafeDrop,
' clsDsPosSafeDrop and clsDrPosSafeDrop, and every query selects the same six columns. Each method
' builds its SELECT text and may add a WHERE clause, taken either from a Guid or from
' caller-supplied SqlParameters, and an ORDER BY clause taken from caller text. It then runs the
' query through a SqlDataAdapter on the connection the caller passes in. The methods share no
' state; each runs under a modPerformance.TraceObject, hands any failure to it and rethrows.
' Thread aborts pass through unchanged, while every other error is wrapped in an
' ApplicationException that names the table and keeps the original as its inner exception.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSafeDrop

    ''' <summary>
    ''' This method is used to retrieve data from the database into a data table
    ''' based on a field data type of  Guid.
    ''' </summary>
    ''' <param name="strOrderBy">A string containing the order by clause.</param>
    ''' <param name="scConnection">A an SqlConnection object representing the current database connection.</param>
    ''' <param name="guidSafeDropGuid">A Guid value that the field(s) are compared to.</param>
    ''' <returns>A clsDtPosSafeDrop containing the data returned.</returns>
    ''' <remarks>
    ''' This method selects the data by filtering on the safe_drop_guid input argument.
    ''' The Sql command used to return the data is built in the method. Therefore changes to the field list
    ''' should be made manually. 
    ''' </remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidSafeDropGuid As Guid) As clsDtPosSafeDrop

        ' The trace object wraps the whole method body, so it is disposed on every exit path,
        ' including the rethrows in the Catch blocks below.
        Using tmTrace As New modPerformance.TraceObject

            ' Assigned only inside the Try. The Return below is reached only after Fill has
            ' finished, because both Catch blocks end by throwing.
            Dim dtData As clsDtPosSafeDrop
            Try
                ' When strOrderBy is Nothing or empty, ORDER BY (SELECT NULL) keeps the statement
                ' complete without asking for any particular order, since a bare ORDER BY with
                ' nothing after it is a syntax error. Any other text is appended verbatim, so a
                ' wrong column name fails only at the server.
                Dim strSql As String = _
                "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] " & _
                "FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' Sixty seconds, twice the SqlCommand default of 30. A query that runs longer
                    ' fails with a timeout that reaches the caller through the generic Catch
                    ' below.
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid. The name must
                    ' match the @SafeDropGuid placeholder exactly, or the server reports an
                    ' undeclared variable.
                    scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)

                    Using daData As New SqlDataAdapter(scCommand)
                        ' Fill matches result columns to the typed table's columns by name. With
                        ' the adapter's default settings, a result column the table lacks is added
                        ' as an extra column instead of filling a typed one.
                        dtData = New clsDtPosSafeDrop
                        ' SqlDataAdapter.Fill opens the connection if it is closed and closes it
                        ' again afterwards, and it leaves an already open connection open. Callers
                        ' may therefore pass either.
                        daData.Fill(dtData)
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                ' ThreadAbortException is caught first so that it is traced and rethrown as is,
                ' instead of being wrapped by the general handler below.
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                ' Every other failure, such as a connection error, a bad strOrderBy or a timeout,
                ' is rethrown wrapped, with the original message appended and the original
                ' exception kept as InnerException.
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Iterates through the database table and returns a dataset
    ''' with all records and fields.
    ''' </summary>
    ''' <returns>A DataSet with all records and fields.</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsPosSafeDrop

        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                ' Has no WHERE and no ORDER BY, so every row of the table comes back in whatever
                ' order the server produces.
                Dim strSql As String = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]"

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop()
                        ' Rows go into the dataset table named "PosSafeDrop". Fill uses that table
                        ' if the typed dataset defines it and creates one otherwise, so callers
                        ' read the result through that name.
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Iterates through the database table and returns a dataset
    ''' with all records and fields.
    ''' </summary>
    ''' <returns>A DataSet with all records and fields.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsPosSafeDrop

        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                ' The same all-rows query as the overload above, with the ORDER BY rule of
                ' GetDataTableSort: empty text falls back to (SELECT NULL).
                Dim strSql As String = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop()
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection,
                                      ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop

        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                Dim strSql As String

                Dim aslWhere As New List(Of String)
                strSql = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]"
                ' Parameter names double as column names, so each parameter must be named after a
                ' PosSafeDrop column. A name that matches no column passes this loop and fails
                ' only when the server runs the query.
                For Each spParam As SqlParameter In aspParams
                    ' This throw happens inside the Try, so the generic Catch below wraps the
                    ' message in a second ApplicationException before it reaches the caller.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name. For example,
                    ' "@SafeDropTerminal" yields "[SafeDropTerminal] = @SafeDropTerminal".
                    aslWhere.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                Next
                If aslWhere.Count > 0 Then
                    ' Two parameters, @SafeDropUser and @SafeDropShiftID, give " WHERE
                    ' [SafeDropUser] = @SafeDropUser AND [SafeDropShiftID] = @SafeDropShiftID".
                    ' Only the values travel as parameters; the column names in the text come from
                    ' the parameter names.
                    strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' AddRange places the caller's own SqlParameter objects into this command's
                    ' collection. ADO.NET rejects a parameter that already belongs to another
                    ' command's collection, so the same objects cannot simply be passed to a
                    ' second call.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop
                        ' An empty result still gives a dataset; its "PosSafeDrop" table simply
                        ' has no rows.
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Adds a caller-chosen sort to the equality filter of the ParamArray GetDataSet. strOrderBy
    ''' comes first in the signature because a ParamArray must be the last parameter.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection,
                                      ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop

        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                Dim strSql As String

                Dim aslWhere As New List(Of String)
                strSql = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]"
                ' Builds the WHERE clause exactly as the ParamArray GetDataSet does, so the same
                ' naming rule and leading-'@' check apply.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aslWhere.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If
                ' strOrderBy is pasted into the statement as SQL text, not bound as a parameter,
                ' and it follows the WHERE clause. It must be a valid column list such as
                ' "[SafeDropDate] DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters are added after the text is complete. The text refers to them
                    ' only by name, so their order in the array does not matter.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Works like the ParamArray GetDataSet, except that a parameter whose Value is a String is
    ''' compared with LIKE. The caller puts any wildcards such as '%' or '_' in the value itself;
    ''' without them LIKE matches much as equality does.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection,
                                  ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop

        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                Dim strSql As String

                Dim aslWhere As New List(Of String)
                strSql = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice rests on the runtime type of Value, not on SqlDbType, so a
                    ' parameter typed NVarChar whose Value is Nothing or DBNull.Value gets '='.
                    ' Example: @SafeDropUser = "ab%" and @SafeDropTerminal = 3 give
                    ' "[SafeDropUser] LIKE @SafeDropUser AND [SafeDropTerminal] =
                    ' @SafeDropTerminal", matching users starting with "ab" on terminal 3.
                    If TypeOf spParam.Value Is String Then
                        aslWhere.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
                    Else
                        ' Guid, date, numeric and DBNull values land here. Under the default
                        ' ANSI_NULLS setting, "= @x" with DBNull.Value is never true, so such a
                        ' clause matches no row.
                        aslWhere.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                    End If
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Setting Value to a pattern does not change the parameter's type; the pattern
                    ' reaches the server as ordinary parameter data, not as SQL text.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Applies the LIKE-or-equals filter of GetDataSetLike, then the ORDER BY rule used throughout
    ''' this class.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection,
                              ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop

        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                Dim strSql As String

                Dim aslWhere As New List(Of String)
                strSql = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The same decision as in GetDataSetLike: string values use LIKE and every
                    ' other value uses '='.
                    If TypeOf spParam.Value Is String Then
                        aslWhere.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
                    Else
                        aslWhere.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                    End If
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If
                ' Appended after the WHERE clause, so the statement reads SELECT … WHERE … ORDER
                ' BY …, and an empty strOrderBy still gives a valid ORDER BY (SELECT NULL).
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Iterates through the database table and returns a dataset
    ''' with all records and fields.
    ''' </summary>
    ''' <returns>A DataSet with all records and fields.</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection,
                                      ByVal guidSafeDropGuid As Guid) As clsDsPosSafeDrop

        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                ' Returns only rows whose SafeDropGuid equals the argument. If none match, the
                ' dataset's table holds no rows rather than the call failing.
                Dim strSql As String = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]" & _
                        " WHERE [SafeDropGuid] = @SafeDropGuid"

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)

                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop()
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Iterates through the database table and returns a dataset
    ''' with all records and fields.
    ''' </summary>
    ''' <returns>A DataSet with all records and fields.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection,
                                      ByVal guidSafeDropGuid As Guid) As clsDsPosSafeDrop

        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                ' With the Guid filter in place, the sort only orders rows that share that Guid.
                ' The fallback for empty text is the same (SELECT NULL).
                Dim strSql As String = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]" & _
                        " WHERE [SafeDropGuid] = @SafeDropGuid" & _
                        " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)

                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop()
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Runs the same Guid-filtered query as the Guid overload of GetDataSet and returns the whole
    ''' dataset, not a single row. Its error text names GetRecord, which tells failures apart in the
    ''' wrapped message.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidSafeDropGuid As System.Guid) As clsDsPosSafeDrop
        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                Dim strSql As String = _
                "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                " FROM [PosSafeDrop]" & _
                " WHERE [SafeDropGuid] = @SafeDropGuid"

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)

                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop()
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetRecord: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Builds the equality filter exactly as the ParamArray GetDataSet does. Every matching row is
    ''' returned in the dataset, and with no parameters that means the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                Dim strSql As String

                Dim aslWhere As New List(Of String)
                strSql = _
                "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name comes from the parameter name, so "@SafeDropGuid" filters on
                    ' [SafeDropGuid].
                    aslWhere.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetRecord: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Uses the same LIKE-or-equals rule as GetDataSetLike and reports failures under the GetRecord
    ''' name.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection,
                              ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop

        Using tmTrace As New modPerformance.TraceObject

            Dim dsData As clsDsPosSafeDrop
            Try
                Dim strSql As String

                Dim aslWhere As New List(Of String)
                strSql = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A string value containing '%' can match several rows, and all of them are
                    ' returned in the dataset.
                    If TypeOf spParam.Value Is String Then
                        aslWhere.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] LIKE ", spParam.ParameterName))
                    Else
                        aslWhere.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                    End If
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using daData As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPosSafeDrop
                        daData.Fill(dsData, "PosSafeDrop")
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetRecord: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row of the whole table, or Nothing when the table is empty. With no ORDER
    ''' BY, the server decides which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDrPosSafeDrop
        Using tmTrace As New modPerformance.TraceObject

            Dim drData As clsDrPosSafeDrop = Nothing
            Try
                Dim strSql As String = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]"

                ' Binding the command to stTransaction lets it run on a connection that has a
                ' pending local transaction, which SqlCommand requires; Nothing works when no
                ' transaction is open.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using daData As New SqlClient.SqlDataAdapter(scCommand)
                        ' The whole result is read into a temporary typed table even though only
                        ' its first row is kept.
                        Using dtData As New clsDtPosSafeDrop()
                            daData.Fill(dtData)
                            If dtData.Rows.Count > 0 Then
                                ' DirectCast relies on clsDtPosSafeDrop creating rows of type
                                ' clsDrPosSafeDrop. A row of any other type would raise
                                ' InvalidCastException, which is reported through the generic
                                ' Catch.
                                drData = DirectCast(dtData.Rows(0), clsDrPosSafeDrop)
                            End If
                        End Using
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Applies the parameter equality filter of the ParamArray GetDataSet inside stTransaction and
    ''' returns the first matching row, or Nothing. With no parameters it behaves like the overload
    ''' above.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSafeDrop
        Using tmTrace As New modPerformance.TraceObject

            Dim drData As clsDrPosSafeDrop = Nothing
            Try
                Dim strSql As String
                Dim aslWhere As New List(Of String)

                strSql = _
                        "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount]" & _
                        " FROM [PosSafeDrop]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The name check and clause building match the other ParamArray methods, so
                    ' the parameters must be named after PosSafeDrop columns.
                    aslWhere.Add(String.Concat("[", spParam.ParameterName.Trim("@"c), "] = ", spParam.ParameterName))
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daData As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtData As New clsDtPosSafeDrop()
                            daData.Fill(dtData)
                            ' Only the first row is kept; any further matches are read but not
                            ' returned, and with no ORDER BY their order is not fixed.
                            If dtData.Rows.Count > 0 Then
                                drData = DirectCast(dtData.Rows(0), clsDrPosSafeDrop)
                            End If
                        End Using
                    End Using
                End Using
            Catch xcp As Threading.ThreadAbortException
                tmTrace.Exception(xcp)
                Throw
            Catch xcp As Exception
                tmTrace.Exception(xcp)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & xcp.Message, xcp)
            End Try
            ' Nothing means no row matched the filter; a returned row carries the six selected
            ' columns.
            Return drData
        End Using
    End Function

End Class
