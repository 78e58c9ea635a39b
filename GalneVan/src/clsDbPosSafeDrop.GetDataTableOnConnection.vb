' Reads rows of the PosSafeDrop table into the typed dataset, table and row classes. Every method
' uses the same six-column SELECT. The parameterised methods add a WHERE clause built from the
' caller's SqlParameter names, and the Sort methods add an ORDER BY. GetRecord and GetRecordLike
' open their own connection from g_strConnectionString; all other methods run on the SqlConnection
' the caller passes in. Every method runs inside a TraceObject that logs any exception. A
' ThreadAbortException is rethrown unchanged, and any other error is wrapped in an
' ApplicationException with the original as the inner exception.
Option Explicit On

Imports System.Data.SqlClient
Imports GalneVan.modGlobals
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbPosSafeDrop
#Region " Public Getters "
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        Using oTrace As New TraceObject()
            Dim dsRet As clsDsPosSafeDrop
            Try
                Dim strSql As String
                Dim aslsWheres As New List(Of String)
                ' This column list is repeated unchanged in every method here, so adding or
                ' renaming a column means editing each copy.
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                For Each spParam As SqlParameter In aspParams
                    ' The name serves both as the placeholder in the SQL text and, once trimmed,
                    ' as the column name, so it must begin with '@'. This exception is thrown
                    ' inside the Try, so the caller receives it wrapped by the general catch
                    ' below.
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The trimmed name goes into the SQL text as written and is not checked
                    ' against the column list, so a name that matches no column fails only at the
                    ' server. A parameter whose value is DBNull still produces "=", which matches
                    ' no rows under SQL Server's default ANSI_NULLS setting.
                    aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " = " & spParam.ParameterName)
                Next
                ' An empty parameter list leaves the statement unfiltered, so every row in the
                ' table is returned.
                If aslsWheres.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", aslsWheres.ToArray())
                End If

                ' This method owns its connection. The Using block disposes of it even when Open
                ' or Fill throws.
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, cnConnection)
                        cmCommand.CommandTimeout = 60
                        ' These are the caller's own SqlParameter objects, not copies. A
                        ' SqlParameterCollection rejects a parameter that another collection
                        ' already holds, so each call needs fresh parameter instances.
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            dsRet = New clsDsPosSafeDrop()
                            ' Rows are loaded into the dataset's table named "PosSafeDrop". When
                            ' nothing matches, that table is simply empty rather than Nothing.
                            daAdapter.Fill(dsRet, "PosSafeDrop")
                        End Using
                    End Using
                    ' The explicit Close comes before the Using ends, and Dispose would close the
                    ' connection anyway.
                    cnConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                ' The message names the method and the table. Keeping the original exception as
                ' InnerException preserves SQL error details for the caller.
                Throw New ApplicationException("clsDbPosSafeDrop.GetRecord: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            ' Execution reaches this line only when Fill completed, because every catch path
            ' throws. That guarantees dsRet has been assigned.
            Return dsRet
        End Using
    End Function

    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        Using oTrace As New TraceObject()
            Dim dsRet As clsDsPosSafeDrop
            Try
                Dim strSql As String
                Dim aslsWheres As New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the value's runtime type at call time, not on the
                    ' parameter's declared SqlDbType. DBNull, Nothing and non-string values such
                    ' as a Guid or a date fall through to "=".
                    If TypeOf spParam.Value Is String Then
                        aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " LIKE " & spParam.ParameterName)
                    Else
                        aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " = " & spParam.ParameterName)
                    End If
                Next
                If aslsWheres.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", aslsWheres.ToArray())
                End If

                ' As in GetRecord, the connection is opened per call from the global connection
                ' string and released by the Using block.
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, cnConnection)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            dsRet = New clsDsPosSafeDrop()
                            daAdapter.Fill(dsRet, "PosSafeDrop")
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetRecord: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return dsRet
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row of an unfiltered read of the whole table, or Nothing when the table is
    ''' empty. The query has no ORDER BY, so which row comes first is not fixed. The whole table is
    ''' still fetched to return that one row.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosSafeDrop
        Using oTrace As New TraceObject()
            Dim drRet As clsDrPosSafeDrop = Nothing
            Try
                Dim strSql As String
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                ' This method uses the caller's connection. SqlDataAdapter.Fill opens a closed
                ' connection and closes it again afterwards, and it leaves an already open
                ' connection open, so the caller keeps ownership either way.
                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        ' Disposing the temporary table at the end of the Using block does not
                        ' detach its rows, so the returned row keeps its values.
                        Using dtSource As New clsDtPosSafeDrop()
                            daAdapter.Fill(dtSource)
                            ' When no rows come back, drRet keeps its initial Nothing and the
                            ' caller must check for that.
                            If dtSource.Rows.Count > 0 Then drRet = dtSource.Rows(0)
                        End Using
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return drRet
        End Using
    End Function

    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSafeDrop
        Using oTrace As New TraceObject()
            Dim drRet As clsDrPosSafeDrop = Nothing
            Try
                Dim strSql As String
                Dim aslsWheres As New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " = " & spParam.ParameterName)
                Next
                If aslsWheres.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", aslsWheres.ToArray())
                End If

                ' There is no Open call here; the caller supplies the connection, and Fill handles
                ' its state as described for the unfiltered overload.
                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtSource As New clsDtPosSafeDrop()
                            daAdapter.Fill(dtSource)
                            If dtSource.Rows.Count > 0 Then drRet = dtSource.Rows(0)
                        End Using
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return drRet
        End Using
    End Function

    ''' <summary>
    ''' This is the single-row form of the LIKE filter: string values use LIKE and other values use
    ''' "=". It returns the first match or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSafeDrop
        Using oTrace As New TraceObject()
            Dim drRet As clsDrPosSafeDrop = Nothing
            Try
                Dim strSql As String
                Dim aslsWheres As New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' As in GetRecordLike, the value's runtime type decides the operator, so a
                    ' value stored as a non-string never gets LIKE.
                    If TypeOf spParam.Value Is String Then
                        aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " LIKE " & spParam.ParameterName)
                    Else
                        aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " = " & spParam.ParameterName)
                    End If
                Next
                If aslsWheres.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", aslsWheres.ToArray())
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtSource As New clsDtPosSafeDrop()
                            daAdapter.Fill(dtSource)
                            If dtSource.Rows.Count > 0 Then drRet = dtSource.Rows(0)
                        End Using
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return drRet
        End Using
    End Function

    ''' <summary>
    ''' Looks up one row by its SafeDropGuid with a fixed WHERE clause, so no name checks are
    ''' needed. It returns Nothing when no row has that Guid. If several rows shared the Guid, only
    ''' the first would come back.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidSafeDropGuid As Guid) As clsDrPosSafeDrop
        Using oTrace As New TraceObject()
            Dim drRet As clsDrPosSafeDrop = Nothing
            Try
                Dim strSql As String
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' AddWithValue infers the parameter type from the Guid, which is
                    ' uniqueidentifier. Guid.Empty is searched for like any other value.
                    cmCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtSource As New clsDtPosSafeDrop()
                            daAdapter.Fill(dtSource)
                            If dtSource.Rows.Count > 0 Then drRet = dtSource.Rows(0)
                        End Using
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataRow: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return drRet
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of the table on the caller's connection. The rows come back in no
    ''' guaranteed order, and an empty table is returned when there are none.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosSafeDrop
        Using oTrace As New TraceObject()
            Dim dtRet As clsDtPosSafeDrop
            Try
                Dim strSql As String
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dtRet = New clsDtPosSafeDrop()
                        daAdapter.Fill(dtRet)
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return dtRet
        End Using
    End Function

    ''' <summary>
    ''' strOrderBy is inserted into the SQL text as written, not passed as a parameter. It must be a
    ''' valid ORDER BY list such as "[SafeDropDate] DESC, [SafeDropTerminal]".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosSafeDrop
        ' Only the SQL text differs from GetDataTable; the connection handling and error wrapping
        ' are the same.
        Using oTrace As New TraceObject()
            Dim dtRet As clsDtPosSafeDrop
            Try
                Dim strSql As String
                ' A Nothing or empty strOrderBy becomes "ORDER BY (SELECT NULL)", which is valid
                ' syntax but sorts by a constant and so imposes no order. For example, "" gives
                ' "... FROM [PosSafeDrop] ORDER BY (SELECT NULL)".
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dtRet = New clsDtPosSafeDrop()
                        daAdapter.Fill(dtRet)
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return dtRet
        End Using
    End Function

    ''' <summary>
    ''' This is the multi-row form of the equality filter in GetRecord. It uses the caller's
    ''' connection and returns all matching rows, or an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSafeDrop
        Using oTrace As New TraceObject()
            Dim dtRet As clsDtPosSafeDrop
            Try
                Dim strSql As String
                Dim aslsWheres As New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Passing the same column twice, such as @SafeDropUser twice, adds two tests
                    ' using one placeholder name, which the server rejects as a duplicate
                    ' parameter. The caller receives that as a wrapped exception.
                    aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " = " & spParam.ParameterName)
                Next
                If aslsWheres.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", aslsWheres.ToArray())
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dtRet = New clsDtPosSafeDrop()
                        daAdapter.Fill(dtRet)
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return dtRet
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter with a caller-supplied sort. The sort text is inserted as
    ''' written, just as in the unfiltered GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSafeDrop
        Using oTrace As New TraceObject()
            Dim dtRet As clsDtPosSafeDrop
            Try
                Dim strSql As String
                Dim aslsWheres As New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " = " & spParam.ParameterName)
                Next
                If aslsWheres.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", aslsWheres.ToArray())
                End If
                ' ORDER BY has to follow the WHERE clause, so it is added only after the filter is
                ' complete. For example, @SafeDropTerminal with "[SafeDropDate] DESC" gives "...
                ' WHERE [SafeDropTerminal] = @SafeDropTerminal ORDER BY [SafeDropDate] DESC".
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dtRet = New clsDtPosSafeDrop()
                        daAdapter.Fill(dtRet)
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return dtRet
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows matching the LIKE-style filter: strings use LIKE and other values use "=".
    ''' No parameters means the whole table.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSafeDrop
        Using oTrace As New TraceObject()
            Dim dtRet As clsDtPosSafeDrop
            Try
                Dim strSql As String
                Dim aslsWheres As New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " LIKE " & spParam.ParameterName)
                    Else
                        aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " = " & spParam.ParameterName)
                    End If
                Next
                If aslsWheres.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", aslsWheres.ToArray())
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dtRet = New clsDtPosSafeDrop()
                        daAdapter.Fill(dtRet)
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return dtRet
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE-style filter with a sort, building the WHERE clause first and then
    ''' appending ORDER BY. An empty strOrderBy falls back to the constant "(SELECT NULL)" as in the
    ''' other Sort methods.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSafeDrop
        Using oTrace As New TraceObject()
            Dim dtRet As clsDtPosSafeDrop
            Try
                Dim strSql As String
                Dim aslsWheres As New List(Of String)
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " LIKE " & spParam.ParameterName)
                    Else
                        aslsWheres.Add("["c & spParam.ParameterName.Trim("@"c) & "]"c & " = " & spParam.ParameterName)
                    End If
                Next
                If aslsWheres.Count > 0 Then
                    strSql = strSql & " WHERE " & String.Join(" AND ", aslsWheres.ToArray())
                End If
                ' strOrderBy is inserted as SQL text rather than passed as a parameter, so it must
                ' be a valid ORDER BY list built only from this table's columns.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dtRet = New clsDtPosSafeDrop()
                        daAdapter.Fill(dtRet)
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return dtRet
        End Using
    End Function

    ''' <summary>
    ''' Runs the same Guid lookup as the single-row overload but returns the whole result table.
    ''' That table holds zero rows when the Guid is absent, so callers test Rows.Count instead of
    ''' checking for Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidSafeDropGuid As Guid) As clsDtPosSafeDrop
        Using oTrace As New TraceObject()
            Dim dtRet As clsDtPosSafeDrop
            Try
                Dim strSql As String
                strSql = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        dtRet = New clsDtPosSafeDrop()
                        daAdapter.Fill(dtRet)
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                oTrace.Exception(exError)
                Throw
            Catch exError As Exception
                oTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & exError.Message, exError)
            End Try
            Return dtRet
        End Using
    End Function

#End Region

End Class
