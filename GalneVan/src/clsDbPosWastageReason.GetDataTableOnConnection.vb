' Reads the PosWastageReason table (WastageReasonID, Text, Enabled) over ADO.NET and returns the
' rows as one typed row, a typed data table or a typed data set. Most overloads build one SELECT
' string from three parts: a fixed column list, an optional WHERE made from the caller's
' SqlParameter names, and, for the Sort variants, an ORDER BY text checked by SafeOrderBy. The
' Like variants match string-valued criteria with LIKE instead of =. Each method runs its command
' on the caller's connection and fills a new typed container through SqlDataAdapter. On failure,
' each one reports the exception to a trace object and then rethrows it, wrapped in an
' ApplicationException except for thread aborts. No state is kept between calls; the only things
' the methods share are SafeOrderBy and the pattern field it reads.
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbPosWastageReason

#Region "Önnur PUBLIC aðgerðir: xGet..."

    ''' <summary>
    ''' Every Sort method pastes the returned text straight into its SQL after ORDER BY, because a
    ''' sort clause cannot be passed as a parameter. Callers invoke this inside their Try, so its
    ''' ArgumentException reaches their callers wrapped in an ApplicationException.
    ''' </summary>
    Private Shared Function SafeOrderBy(ByVal strOrderBy As String) As String
        ' Only word characters, whitespace, square brackets, commas and periods pass. So "[Text]
        ' DESC, [WastageReasonID]" is accepted, while any text with a quote, semicolon, hyphen or
        ' parenthesis throws. Nothing or an empty string gives (SELECT NULL), a sort in no set order.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' Accepted text is returned exactly as given, with no trimming, quoting or bracketing
        ' added.
        Return strOrderBy
    End Function

    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
         ) As clsDbPosWastageReason.clsDrPosWastageReason

        ' Using disposes the trace object on every exit path, whether the method returns normally
        ' or throws.
        Using xray As New modPerformance.TraceObject()
            Dim drReturnValue As clsDbPosWastageReason.clsDrPosWastageReason
            ' Stays Nothing unless the fill yields at least one row, and that Nothing is the "not
            ' found" result callers receive.
            drReturnValue = Nothing
            Try
                Dim sSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim aslCriteria As New List(Of String)
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"
                For Each spParam In aspParams
                    ' The name needs its @ because it serves twice: as the placeholder in the SQL
                    ' and, with the @ trimmed, as the column name. This throw runs inside the Try,
                    ' so the general catch below rewraps it with the GetDataRow prefix. A Nothing
                    ' entry in aspParams also fails here.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                    )
                    ' Trim strips every leading and trailing @, so @Text becomes [Text] = @Text.
                    ' The trimmed name is used as the column name as it stands, so a name that is
                    ' not a column of PosWastageReason makes the server refuse the query.
                    aslCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' Join puts AND between the criteria, so a row must meet all of them. An empty
                ' list leaves the SELECT unfiltered.
                If aslCriteria.Count > 0 Then sSql = sSql & " WHERE " & Join(aslCriteria.ToArray, " AND ")
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    ' CommandTimeout is counted in seconds, so the query may run for up to a
                    ' minute, twice the SqlCommand default of 30.
                    scCommand.CommandTimeout = 60
                    ' The caller's own parameter objects are attached here. SqlParameterCollection
                    ' refuses a parameter that another command still holds, so each call needs
                    ' parameter objects that are not in use elsewhere.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtTable As New clsDbPosWastageReason.clsDtPosWastageReason
                            ' Fill opens scConnection if it is closed and closes it again
                            ' afterwards. A connection that was already open is left open.
                            sdaAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                ' Only the first row is kept; any further matches are dropped.
                                drReturnValue = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                ' A ThreadAbortException is logged and rethrown unchanged, so it keeps its own
                ' type instead of being wrapped like the errors below.
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                ' Every other failure is logged and then wrapped, keeping the original as
                ' InnerException and appending its message. This covers the @ check, SQL errors
                ' and a null parameter.
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            ' Reached only when no exception escaped, so Nothing here always means that no row
            ' matched.
            Return drReturnValue
        End Using

    End Function

    Friend Shared Function GetDataRowLike( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
         ) As clsDbPosWastageReason.clsDrPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim drReturnValue As clsDbPosWastageReason.clsDrPosWastageReason
            drReturnValue = Nothing
            Try
                Dim sSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim aslCriteria As New List(Of String)
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                    )
                    ' TypeOf tests the runtime value, not the column. A Boolean for Enabled or an
                    ' Int32 for WastageReasonID takes the = branch, and so do Nothing and
                    ' DBNull.Value.
                    If TypeOf (spParam.Value) Is String Then
                        aslCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aslCriteria.Count > 0 Then sSql = sSql & " WHERE " & Join(aslCriteria.ToArray, " AND ")
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtTable As New clsDbPosWastageReason.clsDtPosWastageReason
                            sdaAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                ' Only the first row is kept, and there is no ORDER BY. When a
                                ' pattern matches several rows, the server decides which one is
                                ' returned.
                                drReturnValue = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return drReturnValue
        End Using

    End Function

    ''' <summary>
    ''' Looks up a row by its WastageReasonID and returns Nothing when the ID is absent. The SQL is
    ''' fixed text with the ID sent as a parameter, so no criteria list is built.
    ''' </summary>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal intWastageReasonID As Int32 _
         ) As clsDbPosWastageReason.clsDrPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim drReturnValue As clsDbPosWastageReason.clsDrPosWastageReason
            drReturnValue = Nothing
            Try
                Dim sSql As String
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Int32 argument, which gives an int
                    ' parameter.
                    scCommand.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtTable As New clsDbPosWastageReason.clsDtPosWastageReason
                            sdaAdapter.Fill(dtTable)
                            ' For an ID with no matching row, Rows.Count is 0 and the method
                            ' returns Nothing rather than throwing.
                            If dtTable.Rows.Count > 0 Then
                                drReturnValue = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataRow: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return drReturnValue
        End Using

    End Function

    ''' <summary>
    ''' Returns every row of PosWastageReason, in no set order, in a new typed table. An empty
    ''' source table gives a table with zero rows, never Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable( _
            ByVal scConnection As SqlClient.SqlConnection _
         ) As clsDbPosWastageReason.clsDtPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dtReturnValue As clsDbPosWastageReason.clsDtPosWastageReason
            Try
                Dim sSql As String
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' The table is created inside the Try. If anything fails, the catch blocks
                        ' throw, so the Return below never reads an unassigned variable.
                        dtReturnValue = New clsDbPosWastageReason.clsDtPosWastageReason()
                        sdaAdapter.Fill(dtReturnValue)
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dtReturnValue
        End Using

    End Function

    ''' <summary>
    ''' Returns all rows sorted by strOrderBy. Example: 'Text DESC' yields ... ORDER BY Text DESC,
    ''' and an empty string yields ORDER BY (SELECT NULL), which leaves the order unset. Errors
    ''' carry the GetDataTable prefix.
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection _
         ) As clsDbPosWastageReason.clsDtPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dtReturnValue As clsDbPosWastageReason.clsDtPosWastageReason
            Try
                Dim sSql As String
                ' SafeOrderBy runs while the string is built, before any SQL reaches the server. A
                ' rejected clause therefore arrives as an ApplicationException whose inner
                ' exception is the ArgumentException.
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtReturnValue = New clsDbPosWastageReason.clsDtPosWastageReason()
                        sdaAdapter.Fill(dtReturnValue)
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dtReturnValue
        End Using

    End Function

    Friend Shared Function GetDataTable( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
         ) As clsDbPosWastageReason.clsDtPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dtReturnValue As clsDbPosWastageReason.clsDtPosWastageReason
            Try
                Dim sSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim aslCriteria As New List(Of String)
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                    )
                    ' A parameter whose value is DBNull.Value produces a test like [Text] = @Text.
                    ' Under SQL Server's default null comparison, that test matches no row.
                    aslCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If aslCriteria.Count > 0 Then sSql = sSql & " WHERE " & Join(aslCriteria.ToArray, " AND ")
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' These are the same parameter objects whose names were read above, so the
                    ' placeholders in the SQL line up with them by name.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtReturnValue = New clsDbPosWastageReason.clsDtPosWastageReason()
                        sdaAdapter.Fill(dtReturnValue)
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dtReturnValue
        End Using

    End Function

    Friend Shared Function GetDataTableSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
         ) As clsDbPosWastageReason.clsDtPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dtReturnValue As clsDbPosWastageReason.clsDtPosWastageReason
            Try
                Dim sSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim aslCriteria As New List(Of String)
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                    )
                    aslCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If aslCriteria.Count > 0 Then sSql = sSql & " WHERE " & Join(aslCriteria.ToArray, " AND ")
                ' The ORDER BY must follow the WHERE for the SQL to be valid, so it is added only
                ' after the criteria are joined.
                sSql = sSql & " ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtReturnValue = New clsDbPosWastageReason.clsDtPosWastageReason()
                        sdaAdapter.Fill(dtReturnValue)
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dtReturnValue
        End Using

    End Function

    Friend Shared Function GetDataTableLike( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
         ) As clsDbPosWastageReason.clsDtPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dtReturnValue As clsDbPosWastageReason.clsDtPosWastageReason
            Try
                Dim sSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim aslCriteria As New List(Of String)
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                    )
                    ' The choice depends only on the value's runtime type. A string without % or _
                    ' therefore still goes through LIKE, where it behaves much like equality.
                    If TypeOf (spParam.Value) Is String Then
                        aslCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aslCriteria.Count > 0 Then sSql = sSql & " WHERE " & Join(aslCriteria.ToArray, " AND ")
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtReturnValue = New clsDbPosWastageReason.clsDtPosWastageReason()
                        sdaAdapter.Fill(dtReturnValue)
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dtReturnValue
        End Using

    End Function

    ''' <summary>
    ''' Applies the same filter rules as GetDataTableLike and then a sort validated by SafeOrderBy.
    ''' Errors carry the GetDataTable prefix.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
         ) As clsDbPosWastageReason.clsDtPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dtReturnValue As clsDbPosWastageReason.clsDtPosWastageReason
            Try
                Dim sSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim aslCriteria As New List(Of String)
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                    )
                    If TypeOf (spParam.Value) Is String Then
                        aslCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aslCriteria.Count > 0 Then sSql = sSql & " WHERE " & Join(aslCriteria.ToArray, " AND ")
                ' The clause is checked and appended after the LIKE criteria; an empty strOrderBy
                ' gives ORDER BY (SELECT NULL).
                sSql = sSql & " ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtReturnValue = New clsDbPosWastageReason.clsDtPosWastageReason()
                        sdaAdapter.Fill(dtReturnValue)
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dtReturnValue
        End Using

    End Function

    ''' <summary>
    ''' Returns the rows with this WastageReasonID in a table, or an empty table when the ID is
    ''' absent. Callers must check Rows.Count, not test for Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal intWastageReasonID As Int32 _
         ) As clsDbPosWastageReason.clsDtPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dtReturnValue As clsDbPosWastageReason.clsDtPosWastageReason
            Try
                Dim sSql As String
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtReturnValue = New clsDbPosWastageReason.clsDtPosWastageReason()
                        sdaAdapter.Fill(dtReturnValue)
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dtReturnValue
        End Using

    End Function

    ''' <summary>
    ''' The ORDER BY only matters when several rows share the ID. The clause still passes through
    ''' SafeOrderBy, so an invalid clause fails even when the result would have at most one row.
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal intWastageReasonID As Int32 _
         ) As clsDbPosWastageReason.clsDtPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dtReturnValue As clsDbPosWastageReason.clsDtPosWastageReason
            Try
                Dim sSql As String
                ' The ID stays a parameter; only the sort text is pasted into the SQL.
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtReturnValue = New clsDbPosWastageReason.clsDtPosWastageReason()
                        sdaAdapter.Fill(dtReturnValue)
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dtReturnValue
        End Using

    End Function

    ''' <summary>
    ''' Returns all rows inside a new typed data set rather than a standalone table.
    ''' </summary>
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlClient.SqlConnection _
         ) As clsDsPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dsReturnValue As clsDsPosWastageReason
            Try
                Dim sSql As String
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsReturnValue = New clsDsPosWastageReason()
                        ' Fill with the name PosWastageReason loads the rows into the data set's
                        ' table of that name, and creates that table if the data set has none.
                        sdaAdapter.Fill(dsReturnValue, "PosWastageReason")
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dsReturnValue
        End Using

    End Function

    ''' <summary>
    ''' Returns all rows, sorted by the validated strOrderBy, inside a new typed data set. An empty
    ''' clause leaves the order unset.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection _
         ) As clsDsPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dsReturnValue As clsDsPosWastageReason
            Try
                Dim sSql As String
                ' SafeOrderBy runs before the command exists, so a rejected clause never reaches
                ' the server.
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsReturnValue = New clsDsPosWastageReason()
                        sdaAdapter.Fill(dsReturnValue, "PosWastageReason")
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dsReturnValue
        End Using

    End Function

    ''' <summary>
    ''' Returns every row that meets all given parameters as equality tests, inside a new typed data
    ''' set. The criteria are built exactly as in the matching GetDataTable overload.
    ''' </summary>
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
         ) As clsDsPosWastageReason

        Using xray As New modPerformance.TraceObject()
            Dim dsReturnValue As clsDsPosWastageReason
            Try
                Dim sSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim aslCriteria As New List(Of String)
                sSql = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                        "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName _
                    )
                    ' A name such as @WastageReasonID becomes [WastageReasonID] =
                    ' @WastageReasonID. Several criteria are combined with AND below.
                    aslCriteria.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If aslCriteria.Count > 0 Then sSql = sSql & " WHERE " & Join(aslCriteria.ToArray, " AND ")
                Using scCommand As New SqlClient.SqlCommand(sSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsReturnValue = New clsDsPosWastageReason()
                        ' Rows go into the data set's PosWastageReason table; with no matches,
                        ' that table is still present but empty.
                        sdaAdapter.Fill(dsReturnValue, "PosWastageReason")
                    End Using
                End Using
            Catch exception As Threading.ThreadAbortException
                xray.Exception(exception)
                Throw
            Catch exception As Exception
                xray.Exception(exception)
                Throw New ApplicationException( _
                    "clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " _
                    & exception.Message _
                    , exception _
                )
            End Try
            Return dsReturnValue
        End Using

    End Function

#End Region

End Class
