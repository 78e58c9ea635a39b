' Reads rows of the ProductLocation table into clsDsProductLocation, clsDtProductLocation or
' clsDrProductLocation objects through a family of shared query methods. Each method builds one
' SELECT of the same three columns. It may add a WHERE clause built from the caller's SqlParameter
' names, using equality or, in the Like variants, LIKE for string values. It may also add an ORDER
' BY list, which must first match g_strOrderByListPattern. The query then runs through a
' SqlDataAdapter with a 60-second timeout; the dataset methods take only a connection, while the
' row and table methods also take a transaction for the command. Every method works inside a
' TraceObject scope, passes any failure to it, rethrows thread aborts unchanged and wraps every
' other error in an ApplicationException that names the table.
Imports System.Linq
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Valtatia.PropertyGridEditors

Partial Public NotInheritable Class clsDbProductLocation
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        ' The Using disposes the trace object on every exit path, including the Return inside the
        ' adapter block and any exception thrown from the catches below.
        Using TO_MeasureMe As New TraceObject
            Try

                ' Collects one "[column] = @name" condition per parameter; the list is joined into
                ' the WHERE clause after the loop.
                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The check is needed because the same name is used both as the SQL
                    ' placeholder and as the source of the column name. A name without '@' would
                    ' produce an invalid placeholder, so it is rejected before any SQL runs. This
                    ' exception is caught by the general handler below and re-wrapped.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes every leading and trailing '@', so "@fldProductLocationID"
                    ' becomes the condition "[fldProductLocationID] = @fldProductLocationID". The
                    ' value itself never enters the SQL text; it is bound through the parameter.
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam
                ' With two parameters, @fldProductLocationActive and
                ' @fldProductLocationDescription, the result is " WHERE [fldProductLocationActive]
                ' = @fldProductLocationActive AND [fldProductLocationDescription] =
                ' @fldProductLocationDescription". With none, no WHERE is added.
                If (lstParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                ' Fill opens the connection if it is closed and closes it again afterwards; an
                ' already open connection is left open. Callers may therefore pass either state.
                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' The value is in seconds and doubles the SqlCommand default of 30, so a slow
                    ' query fails after one minute with a timeout that the general catch wraps.
                    cmSelect.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached, so their names must
                    ' match the placeholders built above. A parameter that already belongs to
                    ' another command's collection is rejected by AddRange with an
                    ' ArgumentException, so callers need fresh parameter objects for each call.
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Dim dsDataSet As New clsDsProductLocation
                        ' Rows go into the dataset table named "ProductLocation"; the adapter
                        ' creates that table if the dataset does not already have one by that
                        ' name. The returned dataset outlives the disposed command and adapter.
                        daAdapter.Fill(dsDataSet, "ProductLocation")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Placed before the general handler so a thread abort is traced and rethrown as-is
                ' rather than wrapped in an ApplicationException.
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                ' Keeps the original exception as InnerException and appends its message, so
                ' callers see both the table name and the underlying SQL or validation error.
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same filtering as the parameter form of GetDataSet, plus an optional ORDER BY list. Nothing
    ''' or a blank string leaves the row order to the server.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        Using TO_MeasureMe As New TraceObject
            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam
                If (lstParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                ' The sort text is concatenated into the SQL, so it is checked against
                ' g_strOrderByListPattern before use. Nothing skips the check entirely, while an
                ' empty or whitespace string is still tested against the pattern and throws if it
                ' does not match.
                If (strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern)) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                ' A string that passed the pattern but is blank adds nothing, so "" and "   "
                ' behave like Nothing once validated. The clause follows the WHERE, giving for
                ' example "... WHERE [fldProductLocationActive] = @fldProductLocationActive ORDER
                ' BY " plus the caller's list.
                If (Not String.IsNullOrWhiteSpace(strOrderBy)) Then strSQL &= " ORDER BY " & strOrderBy

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Dim dsDataSet As New clsDsProductLocation
                        daAdapter.Fill(dsDataSet, "ProductLocation")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Like the parameter form of GetDataSet, except that parameters holding a String value are
    ''' matched with LIKE, so callers put wildcards such as '%' inside the value itself.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        Using TO_MeasureMe As New TraceObject
            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' DbType. A string parameter "@fldProductLocationDescription" with value
                    ' "Shelf%" yields "[fldProductLocationDescription] LIKE
                    ' @fldProductLocationDescription" and matches descriptions starting with
                    ' "Shelf".
                    If (TypeOf spParam.Value Is String) Then
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Numbers, booleans, Nothing and DBNull all take this branch. Under SQL
                        ' Server's default ANSI_NULLS setting, a comparison with NULL through "="
                        ' matches no row.
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If (lstParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Dim dsDataSet As New clsDsProductLocation
                        daAdapter.Fill(dsDataSet, "ProductLocation")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the Like filtering of GetDataSetLike with the validated ORDER BY of GetDataSetSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        Using TO_MeasureMe As New TraceObject
            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If (TypeOf spParam.Value Is String) Then
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If (lstParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                ' Validation runs only after the WHERE list is built, so a bad '@' prefix is
                ' reported before a bad sort clause when both are present.
                If (strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern)) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                If (Not String.IsNullOrWhiteSpace(strOrderBy)) Then strSQL &= " ORDER BY " & strOrderBy

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Dim dsDataSet As New clsDsProductLocation
                        daAdapter.Fill(dsDataSet, "ProductLocation")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose fldProductLocationID equals the given key. The result is an empty
    ''' ProductLocation table when no row has that key.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldProductLocationID As Int64) As clsDsProductLocation
        Using TO_MeasureMe As New TraceObject
            Try

                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Int64 argument, so the key is sent
                    ' as bigint.
                    cmSelect.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Dim dsDataSet As New clsDsProductLocation
                        daAdapter.Fill(dsDataSet, "ProductLocation")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Key lookup with an optional, validated ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldProductLocationID As Int64) As clsDsProductLocation
        Using TO_MeasureMe As New TraceObject
            Try

                ' Here validation runs first, before any SQL text exists. The same Nothing, empty
                ' and whitespace rules as in the parameter form of GetDataSetSort apply.
                If (strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern)) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                ' A blank sort leaves the key query unchanged; a sort such as
                ' "[fldProductLocationDescription]", if the pattern accepts it, is appended as "
                ' ORDER BY [fldProductLocationDescription]".
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID" &
                    If(String.IsNullOrWhiteSpace(strOrderBy), "", " ORDER BY " & strOrderBy)

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Dim dsDataSet As New clsDsProductLocation
                        daAdapter.Fill(dsDataSet, "ProductLocation")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds and runs the same key query as the key form of GetDataSet; only the method name in
    ''' the wrapped error message differs. The dataset may hold zero rows or more.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldProductLocationID As Int64) As clsDsProductLocation
        Using TO_MeasureMe As New TraceObject
            Try

                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Dim dsDataSet As New clsDsProductLocation
                        daAdapter.Fill(dsDataSet, "ProductLocation")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetRecord: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Equality filter over caller-named parameters, with the same rules as the parameter form of
    ''' GetDataSet, returning a dataset rather than a single row.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        Using TO_MeasureMe As New TraceObject
            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam
                If (lstParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Dim dsDataSet As New clsDsProductLocation
                        daAdapter.Fill(dsDataSet, "ProductLocation")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetRecord: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' LIKE-for-strings filter as in GetDataSetLike, returning the whole filled dataset.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        Using TO_MeasureMe As New TraceObject
            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If (TypeOf spParam.Value Is String) Then
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If (lstParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Dim dsDataSet As New clsDsProductLocation
                        daAdapter.Fill(dsDataSet, "ProductLocation")
                        Return dsDataSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetRecord: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the unfiltered, unsorted table and returns its first row, or Nothing when the table is
    ''' empty. Which row comes first is left to the server because no ORDER BY is sent.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDrProductLocation
        Using TO_MeasureMe As New TraceObject
            ' Declared outside the Try so it can be returned after the error handling; it stays
            ' Nothing unless at least one row is read.
            Dim drRow As clsDrProductLocation = Nothing
            Try
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                ' The command is enlisted in the given transaction. SqlClient refuses to run a
                ' command on a connection with a pending transaction unless this matches it, and
                ' Nothing is accepted only when no transaction is open.
                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Using dtTable As New clsDtProductLocation
                            ' The adapter fills the typed table directly, with no dataset around
                            ' it.
                            daAdapter.Fill(dtTable)
                            ' The row is taken by index 0 and cast to clsDrProductLocation; if the
                            ' table holds another row type, the cast throws InvalidCastException,
                            ' which the general catch wraps.
                            If (dtTable.Rows.Count > 0) Then
                                drRow = CType(dtTable.Rows(0), clsDrProductLocation)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            ' Returning after End Try means every non-throwing path reaches here, either with the
            ' first row or with Nothing.
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Applies the equality filter from the parameter form of GetDataSet inside the caller's
    ''' transaction and keeps only the first matching row.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrProductLocation
        Using TO_MeasureMe As New TraceObject
            Dim drRow As clsDrProductLocation = Nothing
            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam
                If (lstParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Using dtTable As New clsDtProductLocation
                            daAdapter.Fill(dtTable)
                            ' When several rows match, the rest are discarded; the choice among
                            ' them is not fixed because no sort order is sent.
                            If (dtTable.Rows.Count > 0) Then
                                drRow = CType(dtTable.Rows(0), clsDrProductLocation)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' LIKE-for-strings filtering as in GetDataSetLike, inside the caller's transaction, returning
    ''' the first match or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrProductLocation
        Using TO_MeasureMe As New TraceObject
            Dim drRow As clsDrProductLocation = Nothing
            Try

                Dim lstParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' With a string value "%Bay", the condition becomes
                    ' "[fldProductLocationDescription] LIKE @fldProductLocationDescription", for
                    ' example; several rows may match, and only one is kept below.
                    If (TypeOf spParam.Value Is String) Then
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If (lstParams.Count > 0) Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
                End If

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Using dtTable As New clsDtProductLocation
                            daAdapter.Fill(dtTable)
                            If (dtTable.Rows.Count > 0) Then
                                drRow = CType(dtTable.Rows(0), clsDrProductLocation)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Looks up one row by fldProductLocationID within the caller's transaction and returns Nothing
    ''' when the key is absent.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldProductLocationID As Int64) As clsDrProductLocation
        Using TO_MeasureMe As New TraceObject
            Dim drRow As clsDrProductLocation = Nothing
            Try

                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60
                    ' The key is bound as a bigint parameter rather than written into the SQL
                    ' text, as in the key form of GetDataSet.
                    cmSelect.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        Using dtTable As New clsDtProductLocation
                            daAdapter.Fill(dtTable)
                            If (dtTable.Rows.Count > 0) Then
                                drRow = CType(dtTable.Rows(0), clsDrProductLocation)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Returns every ProductLocation row, unfiltered and unsorted, read inside the caller's
    ''' transaction.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtProductLocation
        Using TO_MeasureMe As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)
                        ' Unlike the GetDataRow methods, the table is not wrapped in Using here
                        ' because ownership passes to the caller with the Return.
                        Dim dtTable As New clsDtProductLocation
                        daAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TO_MeasureMe.Exception(ex)
                Throw
            Catch ex As Exception
                TO_MeasureMe.Exception(ex)
                ' Same wrapping as the other methods, with GetDataTable named in the message so
                ' failures can be traced to this method.
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
