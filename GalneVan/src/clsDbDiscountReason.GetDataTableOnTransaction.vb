Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDiscountReason

#Region "Select Functions"

    ''' <summary>
    ''' Gets all values and returns them in a DataTable object.
    ''' </summary>
    ''' <returns>DataTable object. On error, an ApplicationException is thrown.</returns>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtDiscountReason
        ' The Using ends the trace on every exit, including the rethrow paths below, after
        ' ot.Exception has recorded the error.
        Using ot As New TraceObject

            Try
                Const strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                ' stTransaction must be the connection's pending transaction if one is open, or
                ' Nothing otherwise. SqlClient refuses to run a command on a connection whose open
                ' transaction it was not given.
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Sixty seconds, double the SqlCommand default of thirty.
                    scmCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        ' If Fill throws, the catch blocks rethrow, so a caller never receives a
                        ' partly filled table. Fill opens a closed connection and closes it again
                        ' afterwards, and leaves an open one open.
                        GetDataTable = New clsDtDiscountReason
                        sdaDataAdapter.Fill(GetDataTable)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is traced and rethrown unchanged rather than wrapped, so
                ' code handling the abort still sees its own type. This Catch must stay before the
                ' general one, which would otherwise take it first.
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                ' The original exception is kept as InnerException, and the message adds the table
                ' name for the log.
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets all values and returns them in a DataTable object.
    ''' </summary>
    ''' <param name="strOrderBy">SQL ORDER BY statement. E.g. "StudentId DESC, LastName".</param>
    ''' <returns>DataTable object containing sorted results.</returns>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtDiscountReason
        Using ot As New TraceObject

            Try
                ' The check runs inside the Try, so an invalid sort clause also reaches the caller
                ' as the wrapped ApplicationException.
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] ORDER BY " & CheckDiscountReasonOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataTableSort = New clsDtDiscountReason
                        sdaDataAdapter.Fill(GetDataTableSort)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets values and returns them in a DataTable object.
    ''' </summary>
    ''' <param name="aspParams">Array of column names and values to use as filter parameters. Only values specified will be filtered. Column names are case-sensitive and must start with "@".</param>
    ''' <returns>DataTable object containing filtered results.</returns>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtDiscountReason
        Using ot As New TraceObject

            Try
                ' This name check and WHERE building are repeated in every filtering method of
                ' this class. A change to one must be made in all of them to keep the results
                ' consistent.
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each spParam As SqlParameter In aspParams
                    ' Checked before any SQL is built. The throw is inside the Try, so the caller
                    ' receives it wrapped in a second ApplicationException with the table-level
                    ' message in front.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name is the parameter name with "@" trimmed from both ends. So
                    ' "@fldDiscountResonActive" yields "[fldDiscountResonActive] =
                    ' @fldDiscountResonActive". A parameter whose Value is DBNull.Value still
                    ' compares with "=", which never matches a NULL column under default
                    ' ANSI_NULLS, so that filter returns no rows.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters, the WHERE clause is left off and every row is returned, the
                ' same as the overload without parameters.
                If lstWhere.Count > 0 Then
                    'There were valid WHERE parameters
                    strSQL += " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are added, not copies, and ADO.NET
                    ' lets a parameter belong to only one collection at a time. The placeholders
                    ' in the WHERE text match these parameters because both come from the same
                    ' ParameterName.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataTable = New clsDtDiscountReason
                        sdaDataAdapter.Fill(GetDataTable)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets values and returns them in a DataTable object.
    ''' </summary>
    ''' <param name="strOrderBy">SQL ORDER BY statement. E.g. "StudentId DESC, LastName".</param>
    ''' <param name="aspParams">Array of column names and values to use as filter parameters. Only values specified will be filtered. Column names are case-sensitive and must start with "@".</param>
    ''' <returns>DataTable object containing sorted and filtered results.</returns>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtDiscountReason
        Using ot As New TraceObject

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    'There were valid WHERE parameters
                    strSQL += " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' ORDER BY is appended after the optional WHERE, as SQL requires.
                strSQL &= " ORDER BY " & CheckDiscountReasonOrderBy(strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataTableSort = New clsDtDiscountReason
                        sdaDataAdapter.Fill(GetDataTableSort)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets values and returns them in a DataTable object. By default, all WHERE parameters are combined with the AND operator. String comparisons are made with the LIKE operator.
    ''' </summary>
    ''' <param name="aspParams">Array of column names and values to use as filter parameters. Only values specified will be filtered. String comparisons are made with the LIKE operator. Column names are case-sensitive and must start with "@".</param>
    ''' <returns>DataTable object containing filtered results.</returns>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtDiscountReason
        Using ot As New TraceObject

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only values whose runtime type is String use LIKE. Numbers, booleans and
                    ' DBNull use "=". No wildcards are added, so the caller supplies them.
                    ' "Staff%" matches descriptions starting with "Staff", while a value with no %
                    ' or _ behaves like an equality test. A % or _ inside the value always acts as
                    ' a wildcard.
                    If TypeOf spParam.Value Is String Then
                        'Compare strings with LIKE
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    'There were valid WHERE parameters
                    strSQL += " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataTableLike = New clsDtDiscountReason
                        sdaDataAdapter.Fill(GetDataTableLike)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets values and returns them in a DataTable object. By default, all WHERE parameters are combined with the AND operator. String comparisons are made with the LIKE operator.
    ''' </summary>
    ''' <param name="strOrderBy">SQL ORDER BY statement. E.g. "StudentId DESC, LastName".</param>
    ''' <param name="aspParams">Array of column names and values to use as filter parameters. Only values specified will be filtered. String comparisons are made with the LIKE operator. Column names are case-sensitive and must start with "@".</param>
    ''' <returns>DataTable object containing sorted and filtered results.</returns>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtDiscountReason
        Using ot As New TraceObject

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same String-or-not choice between LIKE and "=" as in GetDataTableLike.
                    If TypeOf spParam.Value Is String Then
                        'Compare strings with LIKE
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    'There were valid WHERE parameters
                    strSQL += " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' Same placement as in GetDataTableSort: the sort goes after the filter.
                strSQL &= " ORDER BY " & CheckDiscountReasonOrderBy(strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataTableLikeSort = New clsDtDiscountReason
                        sdaDataAdapter.Fill(GetDataTableLikeSort)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets a single value and returns it in a DataTable object.
    ''' </summary>
    ''' <param name="lngfldDiscountResonID">DiscountResonID column value.</param>
    ''' <returns>DataTable object containing one row.</returns>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldDiscountResonID As Long) As clsDtDiscountReason
        Using ot As New TraceObject

            Try
                Const strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    ' A Long value makes AddWithValue send the parameter as bigint.
                    scmCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataTable = New clsDtDiscountReason
                        sdaDataAdapter.Fill(GetDataTable)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets a single value and returns it in a DataTable object.
    ''' </summary>
    ''' <param name="strOrderBy">SQL ORDER BY statement. E.g. "StudentId DESC, LastName".</param>
    ''' <param name="lngfldDiscountResonID">DiscountResonID column value.</param>
    ''' <returns>DataTable object containing one row. If not found, DataTable has no rows.</returns>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldDiscountResonID As Long) As clsDtDiscountReason
        Using ot As New TraceObject

            Try
                ' The sort applies to whatever rows match the ID. When none match, the table comes
                ' back with no rows.
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID ORDER BY " & CheckDiscountReasonOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    ' Bound the same way as in the unsorted lookup, so both overloads compare the
                    ' ID alike.
                    scmCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataTableSort = New clsDtDiscountReason
                        sdaDataAdapter.Fill(GetDataTableSort)

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function


    ''' <summary>
    ''' Gets all values and returns them in a DataSet object.
    ''' </summary>
    ''' <returns>DataSet object. On error, an ApplicationException is thrown.</returns>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsDiscountReason
        Using ot As New TraceObject

            Try
                Const strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataSet = New clsDsDiscountReason
                        ' Fill places rows in the dataset table with this name and creates an
                        ' untyped one if none exists. The name must therefore match the typed
                        ' table's.
                        sdaDataAdapter.Fill(GetDataSet, "DiscountReason")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets all values and returns them in a DataSet object.
    ''' </summary>
    ''' <param name="strOrderBy">SQL ORDER BY statement. E.g. "StudentId DESC, LastName".</param>
    ''' <returns>DataSet object containing sorted results.</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsDiscountReason
        Using ot As New TraceObject

            Try
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] ORDER BY " & CheckDiscountReasonOrderBy(strOrderBy)
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataSetSort = New clsDsDiscountReason
                        ' Same table name as GetDataSet, so sorted rows land in the same typed
                        ' table.
                        sdaDataAdapter.Fill(GetDataSetSort, "DiscountReason")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets values and returns them in a DataSet object.
    ''' </summary>
    ''' <param name="aspParams">Array of column names and values to use as filter parameters. Only values specified will be filtered. Column names are case-sensitive and must start with "@".</param>
    ''' <returns>DataSet object containing filtered results.</returns>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
        Using ot As New TraceObject

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    'There were valid WHERE parameters
                    strSQL += " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataSet = New clsDsDiscountReason
                        ' Same table-name rule as GetDataSet.
                        sdaDataAdapter.Fill(GetDataSet, "DiscountReason")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets values and returns them in a DataSet object.
    ''' </summary>
    ''' <param name="strOrderBy">SQL ORDER BY statement. E.g. "StudentId DESC, LastName".</param>
    ''' <param name="aspParams">Array of column names and values to use as filter parameters. Only values specified will be filtered. Column names are case-sensitive and must start with "@".</param>
    ''' <returns>DataSet object containing sorted and filtered results.</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
        Using ot As New TraceObject

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    'There were valid WHERE parameters
                    strSQL += " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                strSQL &= " ORDER BY " & CheckDiscountReasonOrderBy(strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Same sixty-second timeout as the other queries, so the sort adds no extra
                    ' allowance.
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataSetSort = New clsDsDiscountReason
                        sdaDataAdapter.Fill(GetDataSetSort, "DiscountReason")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets values and returns them in a DataSet object. By default, all WHERE parameters are combined with the AND operator. String comparisons are made with the LIKE operator.
    ''' </summary>
    ''' <param name="aspParams">Array of column names and values to use as filter parameters. Only values specified will be filtered. String comparisons are made with the LIKE operator. Column names are case-sensitive and must start with "@".</param>
    ''' <returns>DataSet object containing filtered results.</returns>
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
        Using ot As New TraceObject

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        'Compare strings with LIKE
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    'There were valid WHERE parameters
                    strSQL += " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataSetLike = New clsDsDiscountReason
                        ' Same table-name rule as GetDataSet. Filtering by LIKE does not change
                        ' where the rows are placed.
                        sdaDataAdapter.Fill(GetDataSetLike, "DiscountReason")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets values and returns them in a DataSet object. By default, all WHERE parameters are combined with the AND operator. String comparisons are made with the LIKE operator.
    ''' </summary>
    ''' <param name="strOrderBy">SQL ORDER BY statement. E.g. "StudentId DESC, LastName".</param>
    ''' <param name="aspParams">Array of column names and values to use as filter parameters. Only values specified will be filtered. String comparisons are made with the LIKE operator. Column names are case-sensitive and must start with "@".</param>
    ''' <returns>DataSet object containing sorted and filtered results.</returns>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
        Using ot As New TraceObject

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        'Compare strings with LIKE
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    'There were valid WHERE parameters
                    strSQL += " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                ' The clause is validated only after the WHERE text is built. A bad parameter name
                ' therefore fails first and hides any sort error.
                strSQL &= " ORDER BY " & CheckDiscountReasonOrderBy(strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        GetDataSetLikeSort = New clsDsDiscountReason
                        ' Same table-name rule as GetDataSet.
                        sdaDataAdapter.Fill(GetDataSetLikeSort, "DiscountReason")

                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
            End Try

        End Using

    End Function


#End Region

    ''' <summary>
    ''' Whitelist for ORDER BY, holding the same three columns every SELECT here returns. A column
    ''' added to the SELECT lists cannot be sorted on until it is also added here.
    ''' </summary>
    Private Shared ReadOnly astrDiscountReasonSortColumns() As String = {"fldDiscountResonID", "fldDiscountResonDescription", "fldDiscountResonActive"}

    ''' <summary>
    ''' Checks that an ORDER BY clause only names columns of the table, each optionally followed by ASC or DESC.
    ''' </summary>
    Private Shared Function CheckDiscountReasonOrderBy(strOrderBy As String) As String
        ' Null, empty or blank input is rejected because every caller appends the result right
        ' after " ORDER BY ", which would otherwise leave the keyword with nothing after it.
        If String.IsNullOrWhiteSpace(strOrderBy) Then
            Throw New ApplicationException("ORDER BY clause is empty.")
        End If
        For Each strPart As String In strOrderBy.Split(","c)
            ' Splitting with a null separator array splits on any whitespace, and
            ' RemoveEmptyEntries drops runs of it. So "fldDiscountResonID   DESC" gives two words,
            ' and a part holding only spaces gives none.
            Dim astrWords() As String = strPart.Split(DirectCast(Nothing, Char()), StringSplitOptions.RemoveEmptyEntries)
            ' A part must be a column alone or a column plus one direction word. An empty part, as
            ' from the trailing comma in "fldDiscountResonID,", gives zero words and is rejected.
            ' Three or more words are rejected too.
            If astrWords.Length = 0 OrElse astrWords.Length > 2 Then
                Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            End If
            Dim strColumn As String = astrWords(0)
            ' Square brackets are stripped only around a name of at least one character. So
            ' "[fldDiscountResonID]" becomes "fldDiscountResonID", while "[]" stays as it is and
            ' then fails the column check.
            If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
                strColumn = strColumn.Substring(1, strColumn.Length - 2)
            End If
            ' Column names match the fixed list case-insensitively. The error reports the word as
            ' given, brackets included.
            If Not astrDiscountReasonSortColumns.Contains(strColumn, StringComparer.OrdinalIgnoreCase) Then
                Throw New ApplicationException("Invalid ORDER BY column: " & astrWords(0))
            End If
            ' The direction may be ASC or DESC in any case. With no direction word, SQL Server
            ' sorts that column ascending.
            If astrWords.Length = 2 AndAlso Not (String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase)) Then
                Throw New ApplicationException("Invalid ORDER BY direction: " & astrWords(1))
            End If
        Next
        ' The caller's text is returned unchanged, not rebuilt, so whatever passes the checks
        ' above goes verbatim into the SQL after ORDER BY. Any newly accepted form has to be
        ' validated here.
        Return strOrderBy
    End Function

End Class
