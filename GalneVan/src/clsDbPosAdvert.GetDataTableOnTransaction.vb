' Reads rows of the PosAdvert table into a new typed table (clsDtPosAdvert) or typed dataset
' (clsDsPosAdvert), always on the caller's connection and transaction. Each function builds one
' SELECT over the same six columns. It may then add a WHERE clause, either taken from the names of
' the supplied parameters or a fixed AdvertGuid match, and may add an ORDER BY. It then runs the
' text through a SqlDataAdapter with a 60-second timeout. The Like variants use LIKE for
' parameters whose value is a String, and the other variants use equality for every parameter. The
' functions share no state: each reports failures to its own TraceObject and rethrows them,
' unchanged for thread aborts and wrapped in an ApplicationException otherwise.
Imports System.Data.SqlClient
Imports GalneVan.clsDbPosAdvert

Partial Public NotInheritable Class clsDbPosAdvert

#Region "GetDataTable - Sorted"

#Region "All"

    ''' <summary>
    '''     Returns  Typed data table
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosAdvert
        ' The trace object spans the whole call. Both catch blocks report to it, and the Using
        ' disposes it whether the function returns a table or throws.
        Using traceObj As New TraceObject

            ' Building the text, creating the command and filling the table all sit inside this
            ' Try, so any failure reaches the catch blocks below. A null or empty strOrderBy
            ' becomes ORDER BY (SELECT NULL), a constant sort key that SQL Server accepts but that
            ' leaves row order unspecified. Any other text is placed after ORDER BY exactly as
            ' given, so it must be valid T-SQL over these six columns. Example: 'AdvertLength
            ' DESC' gives '... FROM [PosAdvert] ORDER BY AdvertLength DESC'.
            Try

                ' create query (unparameterized)
                Dim strQuery As String = _
                        "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' Sixty seconds instead of the SqlCommand default of 30; a slower query raises
                    ' a SqlException that the general catch wraps. The transaction must belong to
                    ' scConnection, or executing the command throws InvalidOperationException.
                    ' Fill opens the connection only if it is closed and then restores that state,
                    ' and a live transaction means the connection is already open, so it stays
                    ' open after return.
                    cmSel.CommandTimeout = 60

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dtPosAdvert As New clsDtPosAdvert
                        ' fill dataset
                        adSel.Fill(dtPosAdvert)

                        ' return command dataset
                        Return dtPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are caught ahead of the general handler so they are reported and
                ' rethrown as they are, not wrapped in an ApplicationException.
                traceObj.Exception(ex1)
                ' A bare Throw keeps the original exception and its stack trace.
                Throw

            Catch ex As Exception
                ' Every other failure, including SQL errors from a bad ORDER BY text, is reported
                ' and then wrapped. The original stays reachable through InnerException, and its
                ' message is appended to the new message.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function

#Region "Params"
    ''' <summary>
    '''     Returns  Typed data table
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosAdvert
        ' Returns the rows whose columns equal every supplied parameter value. The column names
        ' come from the parameter names, so with an empty ParamArray no WHERE is added and every
        ' row of the table is returned.
        Using traceObj As New TraceObject

            Try

                Dim strQuery As String
                Dim aspTemp As SqlParameter
                ' Holds one predicate per parameter; they are joined with AND, so each added
                ' parameter can only narrow the result. If Nothing is passed in place of the
                ' array, the For Each below throws a NullReferenceException, which the general
                ' catch wraps.
                Dim strWhereClauses As New List(Of String)

                ' create query (unparameterized)
                strQuery = _
                       "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                ' build where clause from parameters
                For Each aspTemp In aspParams

                    ' Each parameter name serves as both the column name and the placeholder, so
                    ' it must start with '@'. A name such as 'AdvertEnabled' is rejected before
                    ' any SQL is sent, and this ApplicationException is itself caught and wrapped
                    ' below.
                    If Not aspTemp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTemp.ParameterName)
                    End If

                    ' Example: '@AdvertEnabled' yields '[AdvertEnabled] = @AdvertEnabled'. Trim
                    ' strips '@' from both ends of the name to get the column name in brackets,
                    ' while the value itself travels as a SQL parameter.
                    strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] = " & _
                        aspTemp.ParameterName)

                Next aspTemp

                ' add where clauses
                If strWhereClauses.Count > 0 Then
                    ' With '@AdvertEnabled' and '@AdvertLength' the query ends with ' WHERE
                    ' [AdvertEnabled] = @AdvertEnabled AND [AdvertLength] = @AdvertLength'. With
                    ' no predicates this step is skipped.
                    strQuery &= " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' Same 60-second limit as the other functions in this class.
                    cmSel.CommandTimeout = 60
                    ' Attaching the caller's parameter objects makes the placeholders written into
                    ' the WHERE text resolve. A SqlParameter can belong to only one
                    ' SqlParameterCollection at a time, so passing objects already attached to
                    ' another command makes AddRange throw.
                    cmSel.Parameters.AddRange(aspParams)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dtPosAdvert As New clsDtPosAdvert
                        ' fill dataset
                        adSel.Fill(dtPosAdvert)

                        ' return command dataset
                        Return dtPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Reported and rethrown unchanged, as in the other functions.
                traceObj.Exception(ex1)
                ' Rethrow keeps the original stack trace.
                Throw

            Catch ex As Exception
                ' Every other failure is wrapped with the inner exception kept.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function
#End Region

#End Region

#Region "Params"
    ''' <summary>
    '''     Returns  Typed data table
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosAdvert
        ' Combines the equality filter of the ParamArray GetDataTable with the ORDER BY handling
        ' of the first GetDataTableSort. With an empty ParamArray it produces the same text as
        ' that first overload, though a call with no parameters binds to the overload without a
        ' ParamArray.
        Using traceObj As New TraceObject

            Try

                Dim strQuery As String
                Dim aspTemp As SqlParameter
                ' Collects the equality predicates that are later joined with AND.
                Dim strWhereClauses As New List(Of String)

                ' create query (unparameterized)
                strQuery = _
                       "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                ' build where clause from parameters
                For Each aspTemp In aspParams

                    ' The '@' prefix is required because the column name is derived from the
                    ' parameter name.
                    If Not aspTemp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTemp.ParameterName)
                    End If

                    ' '@AdvertFileName' becomes '[AdvertFileName] = @AdvertFileName'.
                    strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] = " & _
                        aspTemp.ParameterName)

                Next aspTemp

                ' add where clauses
                If strWhereClauses.Count > 0 Then
                    ' WHERE is added only when at least one parameter was supplied.
                    strQuery &= " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                ' ORDER BY has to follow WHERE, so it is appended last. Example: strOrderBy
                ' 'AdvertFrequency' with one parameter '@AdvertEnabled' gives '... WHERE
                ' [AdvertEnabled] = @AdvertEnabled ORDER BY AdvertFrequency'; Nothing or an empty
                ' string gives 'ORDER BY (SELECT NULL)'.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    cmSel.CommandTimeout = 60
                    ' The parameters must be attached here for the placeholders in the WHERE text
                    ' to resolve.
                    cmSel.Parameters.AddRange(aspParams)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dtPosAdvert As New clsDtPosAdvert
                        ' fill dataset
                        adSel.Fill(dtPosAdvert)

                        ' return command dataset
                        Return dtPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts pass through unwrapped.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Any other error is wrapped, with the cause kept as InnerException.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function
#End Region

#End Region

#Region "GetDataTableLike"

#Region "Params"
    ''' <summary>
    '''     Returns  Typed data table
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosAdvert
        ' Works like the ParamArray GetDataTable, except that a parameter holding a String value
        ' is matched with LIKE, so the caller can supply '%' and '_' wildcards in the value.
        Using traceObj As New TraceObject

            Try

                Dim strQuery As String
                Dim aspTemp As SqlParameter
                ' Collects one predicate per parameter, each either a LIKE or an equality, joined
                ' later with AND.
                Dim strWhereClauses As New List(Of String)

                ' create query (unparameterized)
                strQuery = _
                       "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                ' build where clause from parameters
                For Each aspTemp In aspParams

                    ' The name must start with '@' because the column name is derived from it.
                    If Not aspTemp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTemp.ParameterName)
                    End If

                    ' The choice depends on the runtime type of Value, not on the SqlDbType set on
                    ' the parameter. Example: '@AdvertFileName' with Value '%.png' becomes
                    ' '[AdvertFileName] LIKE @AdvertFileName' and matches names ending in .png. A
                    ' Guid, number, Boolean, Nothing or DBNull value falls to the equality branch.
                    If TypeOf (aspTemp.Value) Is String Then
                        strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] LIKE " & _
                            aspTemp.ParameterName)

                    Else
                        ' Non-string values keep exact equality, e.g. '[AdvertEnabled] =
                        ' @AdvertEnabled'.
                        strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] = " & _
                            aspTemp.ParameterName)

                    End If


                Next aspTemp

                ' add where clauses
                If strWhereClauses.Count > 0 Then
                    ' Mixed predicates join the same way, e.g. '[AdvertFileName] LIKE
                    ' @AdvertFileName AND [AdvertEnabled] = @AdvertEnabled'.
                    strQuery &= " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    cmSel.CommandTimeout = 60
                    ' The wildcards stay inside the parameter value; only the LIKE keyword appears
                    ' in the SQL text.
                    cmSel.Parameters.AddRange(aspParams)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dtPosAdvert As New clsDtPosAdvert
                        ' fill dataset
                        adSel.Fill(dtPosAdvert)

                        ' return command dataset
                        Return dtPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are rethrown without wrapping.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Other failures are wrapped with the original kept as InnerException.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function
#End Region
#End Region

#Region "GetDataTableLike - Sorted"

#Region "Params"
    ''' <summary>
    '''     Returns  Typed data table
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosAdvert
        ' The LIKE or equality filtering of GetDataTableLike, followed by the caller's ORDER BY.
        Using traceObj As New TraceObject

            Try

                Dim strQuery As String
                Dim aspTemp As SqlParameter
                Dim strWhereClauses As New List(Of String)

                ' create query (unparameterized)
                strQuery = _
                       "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                ' build where clause from parameters
                For Each aspTemp In aspParams

                    If Not aspTemp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTemp.ParameterName)
                    End If

                    ' A String value selects LIKE and any other value selects equality, decided
                    ' per parameter.
                    If TypeOf (aspTemp.Value) Is String Then
                        strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] LIKE " & _
                            aspTemp.ParameterName)

                    Else
                        ' For example, a Guid value for '@AdvertGuid' gives '[AdvertGuid] =
                        ' @AdvertGuid'.
                        strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] = " & _
                            aspTemp.ParameterName)

                    End If


                Next aspTemp

                ' add where clauses
                If strWhereClauses.Count > 0 Then
                    strQuery &= " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                ' Appended after WHERE. Empty or Nothing gives ORDER BY (SELECT NULL), meaning no
                ' defined order.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    cmSel.CommandTimeout = 60
                    ' The caller's parameters supply the values for the LIKE and equality
                    ' placeholders.
                    cmSel.Parameters.AddRange(aspParams)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dtPosAdvert As New clsDtPosAdvert
                        ' fill dataset
                        adSel.Fill(dtPosAdvert)

                        ' return command dataset
                        Return dtPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are rethrown as they are.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Other failures are wrapped, keeping the inner exception.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function
#End Region
#End Region

#Region "Sorted GetDataTable"

    ''' <summary>
    '''     Returns  Typed data table
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidAdvertGuid As system.Guid _
        ) As clsDtPosAdvert
        ' A call whose third argument is a Guid binds here, and one passing SqlParameter objects
        ' binds to the ParamArray overload. The WHERE text is fixed, so no name checks are needed.
        ' A guid with no matching row yields an empty table, not Nothing.
        Using traceObj As New TraceObject

            Try

                ' create query (unparameterized)
                Dim strQuery As String = _
                        "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert] " & _
                        "WHERE [AdvertGuid] = @AdvertGuid"

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' The AddWithValue call below infers SqlDbType.UniqueIdentifier from the Guid,
                    ' so the comparison runs on the uniqueidentifier type.
                    cmSel.CommandTimeout = 60

                    ' add select parameters
                    cmSel.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dtPosAdvert As New clsDtPosAdvert
                        ' fill dataset
                        adSel.Fill(dtPosAdvert)

                        ' return command dataset
                        Return dtPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are rethrown unchanged.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Other failures are wrapped with the original kept.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function

    ''' <summary>
    '''     Returns  Typed data table
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidAdvertGuid As system.Guid _
        ) As clsDtPosAdvert
        ' The fixed AdvertGuid filter plus the caller's sort. The ORDER BY only matters if more
        ' than one row shares the guid.
        Using traceObj As New TraceObject

            Try

                ' create query (unparameterized)
                Dim strQuery As String = _
                        "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert] " & _
                        "WHERE [AdvertGuid] = @AdvertGuid" & _
                        " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' The single @AdvertGuid placeholder is filled by AddWithValue below.
                    cmSel.CommandTimeout = 60

                    ' add select parameters
                    cmSel.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dtPosAdvert As New clsDtPosAdvert
                        ' fill dataset
                        adSel.Fill(dtPosAdvert)

                        ' return command dataset
                        Return dtPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts pass through unwrapped.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Other failures are wrapped with InnerException set.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function

#End Region

#Region "Get Dataset"

#Region "All"

    ''' <summary>
    '''     Returns typed dataset
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosAdvert
        ' Returns every row, but in a new typed dataset instead of a bare table. Fill is given the
        ' table name PosAdvert, so the rows go into the dataset's table of that name.
        Using traceObj As New TraceObject

            Try

                ' create query (unparameterized)
                Dim strQuery As String = _
                        "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' Because of the name passed to Fill, callers read the rows from the dataset's
                    ' PosAdvert table.
                    cmSel.CommandTimeout = 60

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dsPosAdvert As New clsDsPosAdvert

                        ' fill dataset
                        adSel.Fill(dsPosAdvert, "PosAdvert")

                        ' return command dataset
                        Return dsPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are rethrown as they are.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' The dataset functions wrap other failures with a GetDataSet message; the
                ' original stays as InnerException.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function

    ''' <summary>
    '''     Returns typed dataset
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosAdvert
        ' Same SQL as the first GetDataTableSort, with the sorted rows filled into the dataset's
        ' PosAdvert table. An empty or Nothing strOrderBy means no defined order.
        Using traceObj As New TraceObject

            Try

                ' create query (unparameterized)
                Dim strQuery As String = _
                        "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' Rows keep the ORDER BY sequence as they are added to the PosAdvert table.
                    cmSel.CommandTimeout = 60

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dsPosAdvert As New clsDsPosAdvert

                        ' fill dataset
                        adSel.Fill(dsPosAdvert, "PosAdvert")

                        ' return command dataset
                        Return dsPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are rethrown as they are.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Other failures are wrapped with the cause kept.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function

#End Region

#Region "Params"
    ''' <summary>
    '''     Returns  Typed dataset
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        ' The equality filter of the ParamArray GetDataTable, returned as a dataset; with no
        ' parameters every row is loaded.
        Using traceObj As New TraceObject

            Try

                Dim strQuery As String
                Dim aspTemp As SqlParameter
                ' One equality predicate per parameter, later joined with AND.
                Dim strWhereClauses As New List(Of String)

                ' create query (unparameterized)
                strQuery = _
                       "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                ' build where clause from parameters
                For Each aspTemp In aspParams

                    ' A name without a leading '@' is rejected before anything runs.
                    If Not aspTemp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTemp.ParameterName)
                    End If

                    ' '@AdvertLength' becomes '[AdvertLength] = @AdvertLength'.
                    strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] = " & _
                        aspTemp.ParameterName)

                Next aspTemp

                ' add where clauses
                If strWhereClauses.Count > 0 Then
                    ' WHERE is added only when there are predicates.
                    strQuery &= " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    cmSel.CommandTimeout = 60
                    ' The caller's objects are attached to this command; a SqlParameter can sit in
                    ' only one parameter collection at a time.
                    cmSel.Parameters.AddRange(aspParams)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dsPosAdvert As New clsDsPosAdvert

                        ' fill dataset
                        adSel.Fill(dsPosAdvert, "PosAdvert")

                        ' return command dataset
                        Return dsPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are rethrown as they are.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Other failures are wrapped with InnerException kept.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function

#End Region

#Region "Sort"

    ''' <summary>
    ''' The equality filter, then the caller's ORDER BY, loaded into the dataset's PosAdvert table.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        Using traceObj As New TraceObject

            Try

                Dim strQuery As String
                Dim aspTemp As SqlParameter
                ' Collects the equality predicates that are later joined with AND.
                Dim strWhereClauses As New List(Of String)

                ' create query (unparameterized)
                strQuery = _
                       "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                ' build where clause from parameters
                For Each aspTemp In aspParams

                    ' The column name is derived from the parameter name, so the '@' prefix is
                    ' mandatory.
                    If Not aspTemp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTemp.ParameterName)
                    End If

                    ' Each parameter adds one equality test on the column of the same name.
                    strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] = " & _
                        aspTemp.ParameterName)

                Next aspTemp

                ' add where clauses
                If strWhereClauses.Count > 0 Then
                    ' WHERE precedes the ORDER BY that is appended next.
                    strQuery &= " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                ' Empty or Nothing sorts by (SELECT NULL), meaning no defined order; any other
                ' text is used exactly as given.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    cmSel.CommandTimeout = 60
                    ' Supplies the values for the placeholders in the WHERE text.
                    cmSel.Parameters.AddRange(aspParams)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dsPosAdvert As New clsDsPosAdvert

                        ' fill dataset
                        adSel.Fill(dsPosAdvert, "PosAdvert")

                        ' return command dataset
                        Return dsPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are rethrown as they are.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Other failures are wrapped with the cause kept.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function

#End Region
#End Region

#Region "GetDataSetLike"

#Region "Params"
    ''' <summary>
    '''     Returns  Typed dataset
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        ' Returns the dataset form of GetDataTableLike: String values are matched with LIKE and
        ' all other values with equality.
        Using traceObj As New TraceObject

            Try

                Dim strQuery As String
                Dim aspTemp As SqlParameter
                ' Collects the mixed LIKE and equality predicates, joined with AND.
                Dim strWhereClauses As New List(Of String)

                ' create query (unparameterized)
                strQuery = _
                       "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                ' build where clause from parameters
                For Each aspTemp In aspParams

                    ' The '@' prefix is checked before the column name is derived.
                    If Not aspTemp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTemp.ParameterName)
                    End If

                    ' The runtime type of Value picks the operator, e.g. Value 'intro%' gives
                    ' LIKE, while Value True gives equality.
                    If TypeOf (aspTemp.Value) Is String Then
                        strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] LIKE " & _
                            aspTemp.ParameterName)

                    Else
                        ' Non-string values, including DBNull, use equality.
                        strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] = " & _
                            aspTemp.ParameterName)

                    End If

                Next aspTemp

                ' add where clauses
                If strWhereClauses.Count > 0 Then
                    ' With no parameters, no WHERE is added and all rows are loaded.
                    strQuery &= " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    cmSel.CommandTimeout = 60
                    ' The wildcards stay inside these parameter values.
                    cmSel.Parameters.AddRange(aspParams)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dsPosAdvert As New clsDsPosAdvert

                        ' fill dataset
                        adSel.Fill(dsPosAdvert, "PosAdvert")

                        ' return command dataset
                        Return dsPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are rethrown as they are.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Other failures are wrapped, keeping the inner exception.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function

#End Region

#Region "Sort"

    ''' <summary>
    '''     Returns  Typed dataset
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        ' LIKE or equality filtering and the caller's ORDER BY, loaded into the dataset's
        ' PosAdvert table.
        Using traceObj As New TraceObject

            Try

                Dim strQuery As String
                Dim aspTemp As SqlParameter
                ' One predicate per parameter, joined with AND.
                Dim strWhereClauses As New List(Of String)

                ' create query (unparameterized)
                strQuery = _
                       "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert]"

                ' build where clause from parameters
                For Each aspTemp In aspParams

                    ' A name must start with '@', or an exception is thrown before any query runs.
                    If Not aspTemp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTemp.ParameterName)
                    End If

                    ' A String value selects LIKE and any other value selects equality.
                    If TypeOf (aspTemp.Value) Is String Then
                        strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] LIKE " & _
                            aspTemp.ParameterName)

                    Else
                        ' Equality for Guid, numeric, Boolean or null values.
                        strWhereClauses.Add("[" & aspTemp.ParameterName.Trim("@") & "] = " & _
                            aspTemp.ParameterName)

                    End If

                Next aspTemp

                ' add where clauses
                If strWhereClauses.Count > 0 Then
                    ' WHERE comes before the ORDER BY.
                    strQuery &= " WHERE " & Join(strWhereClauses.ToArray(), " AND ")
                End If

                ' An empty or Nothing strOrderBy gives (SELECT NULL), meaning no defined order.
                strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    cmSel.CommandTimeout = 60
                    ' Supplies the values for the LIKE and equality placeholders.
                    cmSel.Parameters.AddRange(aspParams)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dsPosAdvert As New clsDsPosAdvert

                        ' fill dataset
                        adSel.Fill(dsPosAdvert, "PosAdvert")

                        ' return command dataset
                        Return dsPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are rethrown as they are.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Other failures are wrapped with InnerException kept.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function

#End Region
#End Region

#Region "GetDataSet"

    ''' <summary>
    '''     Returns typed dataset
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal guidAdvertGuid As system.Guid _
        ) As clsDsPosAdvert
        ' The dataset counterpart of GetDataTable by guid. A guid with no match leaves the
        ' PosAdvert table empty, and the dataset is still returned.
        Using traceObj As New TraceObject

            Try

                ' create query (unparameterized)
                Dim strQuery As String = _
                        "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], " & _
                            "[AdvertEnabled] " & _
                        "FROM [PosAdvert] " & _
                        "WHERE [AdvertGuid] = @AdvertGuid"

                ' create command object
                Using cmSel As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' The Guid value is bound to @AdvertGuid by the AddWithValue below.
                    cmSel.CommandTimeout = 60

                    ' add select parameters
                    cmSel.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)

                    ' create data adapter
                    Using adSel As New SqlDataAdapter(cmSel)

                        ' create dataset
                        Dim dsPosAdvert As New clsDsPosAdvert

                        ' fill dataset
                        adSel.Fill(dsPosAdvert, "PosAdvert")

                        ' return command dataset
                        Return dsPosAdvert

                    End Using ' adSel

                End Using ' cmSel

            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are rethrown unchanged.
                traceObj.Exception(ex1)
                Throw

            Catch ex As Exception
                ' Other failures are wrapped with the original kept as InnerException.
                traceObj.Exception(ex)
                ' throw new exception
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)

            End Try

        End Using ' traceObj
    End Function

#End Region

End Class
