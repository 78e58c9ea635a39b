' Reads rows of the PosSafeDrop table through a caller-supplied SqlConnection and SqlTransaction,
' and returns them as a single typed row, a typed table or a typed dataset. Every method builds a
' SELECT over the same six columns. It may add a WHERE clause built from SqlParameter names or a
' fixed SafeDropGuid filter, and may append caller-supplied ORDER BY text, then runs the query
' through a SqlDataAdapter with a 60-second timeout. The parameter-driven methods require each
' parameter name to start with '@' and to match a column name once the '@' is removed. Each call
' runs inside a TraceObject; failures are passed to it and rethrown as ApplicationException with
' the inner exception kept, while ThreadAbortException is rethrown unchanged.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data.SqlClient
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbPosSafeDrop
#Region " GetDataRowLike Functions (SqlConnection)"
    ''' <summary>
    ''' Returns a data row (Pattern) of [PosSafeDrop] object from the database.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosSafeDrop.clsDrPosSafeDrop
        ' Builds a WHERE clause from the parameters, using LIKE for string values and = for all
        ' others, and returns only the first matching row, or Nothing when nothing matches. The
        ' query has no ORDER BY, so when several rows match, the server decides which one comes
        ' first.
        Using [to] As New TraceObject
            Dim dr As clsDbPosSafeDrop.clsDrPosSafeDrop = Nothing
            Try
                Dim strSql As String
                Dim aParams As List(Of String) = New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                ' Each parameter becomes one condition, with its name minus the '@' used as the
                ' column name, so @SafeDropUser filters [SafeDropUser]. A name that is not a
                ' column of PosSafeDrop fails only when SQL Server runs the query. An empty
                ' ParamArray leaves the list empty and the query reads the whole table.
                For Each param As SqlParameter In aspParams
                    ' The '@' check runs before any SQL is sent; the ApplicationException it
                    ' throws is caught by the general handler below and wrapped again like any
                    ' other failure.
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' String values are compared with LIKE so the caller can put wildcards into
                    ' the value. For example, a value of "T1%" for @SafeDropTerminal matches T1,
                    ' T12 and T1A, while a value with no wildcards matches like equality. Guid,
                    ' date and numeric values use =.
                    If TypeOf param.Value Is String Then
                        aParams.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        aParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If (aParams.Count > 0) Then
                    ' Example: @SafeDropUser (String) and @SafeDropShiftID (Integer) yield ...
                    ' WHERE [SafeDropUser] LIKE @SafeDropUser AND [SafeDropShiftID] =
                    ' @SafeDropShiftID, so a row must satisfy every condition to be returned.
                    strSql &= " WHERE " & Join(aParams.ToArray, " AND ")
                End If
                ' Passing the transaction enlists the command in it. SqlClient rejects a command
                ' that lacks it when the connection has a pending local transaction, and with it
                ' the read sees that transaction's uncommitted changes.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' CommandTimeout is in seconds; a query running longer than 60 raises a
                    ' SqlException, which reaches the caller as the wrapped ApplicationException
                    ' below.
                    scCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached to the command. Values
                    ' bind because the placeholders written into the WHERE text were built from
                    ' these same names.
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtPosSafeDrop()
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards; a connection that is already open is left open.
                            daAdapter.Fill(dt)
                            ' Zero rows leave dr as Nothing, which is what callers receive for no
                            ' match. The DirectCast relies on clsDtPosSafeDrop producing rows of
                            ' type clsDrPosSafeDrop.
                            If dt.Rows.Count > 0 Then
                                dr = DirectCast(dt.Rows(0), clsDbPosSafeDrop.clsDrPosSafeDrop)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' ThreadAbortException is caught separately so it is logged and rethrown as is,
                ' instead of being wrapped by the general handler below.
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                ' Every other failure, such as a bad parameter name, a SQL error or a timeout, is
                ' logged and rethrown as ApplicationException with the original as InnerException
                ' and its message appended.
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
            Return dr
        End Using
    End Function
#End Region

#Region " GetDataRow Functions (SqlConnection)"
    ''' <summary>
    ''' Fetches one row by its SafeDropGuid key and returns Nothing when no row has that Guid, so
    ''' callers must test the result before using it.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection,
                                      ByVal stTransaction As SqlTransaction,
                                      ByVal guidSafeDropGuid As Guid) As clsDbPosSafeDrop.clsDrPosSafeDrop
        Using [to] As New TraceObject
            Dim dr As clsDbPosSafeDrop.clsDrPosSafeDrop = Nothing
            Try
                Dim strSql As String
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid value, which gives a
                    ' uniqueidentifier parameter for the key comparison.
                    scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtPosSafeDrop()
                            daAdapter.Fill(dt)
                            ' A key lookup normally yields zero or one row; with zero rows dr
                            ' stays Nothing, otherwise the first row is cast to the typed row
                            ' class.
                            If dt.Rows.Count > 0 Then
                                dr = DirectCast(dt.Rows(0), clsDbPosSafeDrop.clsDrPosSafeDrop)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
            Return dr
        End Using
    End Function
#End Region

#Region " GetDataTable Functions (SqlConnection)"
    ''' <summary>
    ''' Returns the whole PosSafeDrop table, unfiltered and in no guaranteed order; when there are
    ''' no rows, an empty table is returned instead of Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbPosSafeDrop.clsDtPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        ' The table is not in a Using block because it is returned and the caller
                        ' owns it; leaving through Return still disposes the adapter and the
                        ' command.
                        Dim dt As New clsDtPosSafeDrop()
                        daAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' strOrderBy is appended as SQL text, so it must be a valid ORDER BY list such as
    ''' "[SafeDropDate] DESC, [SafeDropAmount]".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbPosSafeDrop.clsDtPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                ' An empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL), which SQL Server
                ' accepts as a sort expression that imposes no order, so the statement stays
                ' valid. For example, strOrderBy = "[SafeDropAmount] DESC" gives ... FROM
                ' [PosSafeDrop] ORDER BY [SafeDropAmount] DESC.
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtPosSafeDrop()
                        daAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Filters with equality only, even for string values, unlike the Like variants; each parameter
    ''' name maps to a column as in GetDataRowLike. With no parameters the result is the whole
    ''' table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosSafeDrop.clsDtPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                Dim aParams As List(Of String) = New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Example: @SafeDropTerminal = "T1%" here matches only a terminal literally
                    ' named T1%, whereas GetDataTableLike would treat the % as a wildcard.
                    aParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If (aParams.Count > 0) Then
                    strSql &= " WHERE " & Join(aParams.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Attaching the same parameter objects whose names were written into the WHERE
                    ' text lets each @Name placeholder bind to its value.
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtPosSafeDrop()
                        daAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same equality filter as the overload above, followed by the ORDER BY text; the WHERE clause
    ''' is added first because SQL requires ORDER BY to come after it.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosSafeDrop.clsDtPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                Dim aParams As List(Of String) = New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    aParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If (aParams.Count > 0) Then
                    strSql &= " WHERE " & Join(aParams.ToArray, " AND ")
                End If
                ' For example, strOrderBy "[SafeDropDate] DESC" with @SafeDropShiftID gives ...
                ' WHERE [SafeDropShiftID] = @SafeDropShiftID ORDER BY [SafeDropDate] DESC; an
                ' empty strOrderBy again falls back to (SELECT NULL).
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtPosSafeDrop()
                        daAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " GetDataTableLike Functions (SqlConnection)"
    ''' <summary>
    ''' Table counterpart of GetDataRowLike: the same filter (LIKE for strings, = for other values),
    ''' but it returns every matching row instead of only the first.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosSafeDrop.clsDtPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                Dim aParams As List(Of String) = New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Only the runtime type of Value decides the operator, so a value of
                    ' DBNull.Value or a number still uses = even when the column holds text.
                    If TypeOf param.Value Is String Then
                        aParams.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        aParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If (aParams.Count > 0) Then
                    strSql &= " WHERE " & Join(aParams.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtPosSafeDrop()
                        daAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Combines the LIKE/= filter with caller-supplied ORDER BY text; with no parameters and an
    ''' empty strOrderBy it reads the whole table with ORDER BY (SELECT NULL).
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosSafeDrop.clsDtPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                Dim aParams As List(Of String) = New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    If TypeOf param.Value Is String Then
                        aParams.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        aParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If (aParams.Count > 0) Then
                    strSql &= " WHERE " & Join(aParams.ToArray, " AND ")
                End If
                ' The ORDER BY is appended after the optional WHERE clause, e.g. ... WHERE
                ' [SafeDropUser] LIKE @SafeDropUser ORDER BY [SafeDropDate].
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtPosSafeDrop()
                        daAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " GetDataTable(guidSafeDropGuid) Functions (SqlConnection)"
    ''' <summary>
    ''' Returns a table instead of a single row for the SafeDropGuid lookup, so no match gives an
    ''' empty table instead of Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection,
                                        ByVal stTransaction As SqlTransaction,
                                        ByVal guidSafeDropGuid As Guid) As clsDbPosSafeDrop.clsDtPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtPosSafeDrop()
                        daAdapter.Fill(dt)
                        ' The filled table is handed to the caller, who owns it; the adapter and
                        ' command are disposed as the Using blocks unwind.
                        Return dt
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Sorts the rows matched by SafeDropGuid using strOrderBy and falls back to (SELECT NULL) when
    ''' strOrderBy is empty.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
                                            ByVal scConnection As SqlConnection,
                                            ByVal stTransaction As SqlTransaction,
                                            ByVal guidSafeDropGuid As Guid) As clsDbPosSafeDrop.clsDtPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                ' The Guid comparison stays parameterised, while the ORDER BY text is inserted
                ' into the statement as written.
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim dt As New clsDtPosSafeDrop()
                        daAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " GetDataSet Functions (SqlConnection)"
    ''' <summary>
    ''' Fills a new clsDsPosSafeDrop with the whole table; the caller owns the returned dataset.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsPosSafeDrop()
                        ' Fill writes into the dataset table named PosSafeDrop and creates it if
                        ' the dataset has no table of that name, so the rows are read through that
                        ' table name.
                        daAdapter.Fill(ds, "PosSafeDrop")
                        Return ds
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Dataset version of GetDataTableSort; the same strOrderBy rules apply, including the (SELECT
    ''' NULL) fallback for empty text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsPosSafeDrop()
                        daAdapter.Fill(ds, "PosSafeDrop")
                        Return ds
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        Using [to] As New TraceObject
            Try
                Dim strSql As String
                Dim aParams As List(Of String) = New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    aParams.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If (aParams.Count > 0) Then
                    strSql &= " WHERE " & Join(aParams.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsPosSafeDrop()
                        ' As in GetDataSet, only the PosSafeDrop table of the new dataset receives
                        ' rows; the dataset is returned after the adapter and command are
                        ' disposed.
                        daAdapter.Fill(ds, "PosSafeDrop")
                        Return ds
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                [to].Exception(exThread)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

End Class
