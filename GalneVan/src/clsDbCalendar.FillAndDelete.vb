Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCalendar

#Region "non-transactional functions"
    ''' <summary>
    ''' Fill data to given DataSet from database and optionally order them.
    ''' </summary>
    ''' <param name="dsDataSet">[IN][OUT] DataSet to which to add retrieved records</param>
    ''' <param name="strOrderBy">[IN] Column by which to order records or "" if no ordering should be applied</param>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="aspParams">[IN] Optional parameters to use for searching records.
    ''' For strings LIKE is used (e.g. wildcards % can be used) and for all other types '=' is used</param>
    ''' <remarks>
    ''' In dsDataSet in DataTable "Calendar" will be retrieved records.
    ''' For available columns and their meaning in data table "Calendar" @see clsDbCalendar .
    ''' </remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Builds a filtered and optionally sorted SELECT on an open connection without a
        ' transaction. String parameters are matched with LIKE, and all other types with '='.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String, aspParam As SqlParameter
                Dim colWhere As New List(Of String)

                strSQL = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each aspParam In aspParams
                    ' The column name is taken from the parameter name minus its '@', so every
                    ' parameter name must match a Calendar column. This exception is raised inside
                    ' the Try, so callers receive it wrapped in the ApplicationException thrown by
                    ' the outer handler.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        ' Only a String value switches to LIKE, so % and _ in it act as wildcards,
                        ' and a string without them matches as equality. Every other value type,
                        ' such as dates, integers and booleans, is compared with '='.
                        colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next

                If colWhere.Count > 0 Then
                    ' Clauses are combined with AND in parameter order. For example, @Name =
                    ' "Chr%" and @IsPublicHoliday = True give "WHERE [Name] LIKE @Name AND
                    ' [IsPublicHoliday] = @IsPublicHoliday". With no parameters no WHERE is added,
                    ' and every row is loaded.
                    strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                End If

                If strOrderBy <> "" Then
                    ' strOrderBy is appended exactly as given, so it must already be valid text
                    ' for an ORDER BY clause, for example "[CalendarDate] DESC". VB compares
                    ' Nothing as equal to "", so both Nothing and "" skip the sort.
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scmdSelect As New SqlCommand(strSQL, scConnection)
                    ' This timeout is 60 seconds, twice the SqlCommand default of 30.
                    scmdSelect.CommandTimeout = 60
                    ' AddRange attaches the caller's own parameter objects to this command. An
                    ' SqlParameter can belong to only one command's collection, so callers must
                    ' pass new parameter objects on each call.
                    scmdSelect.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scmdSelect)
                        ' Rows are appended to the DataTable "Calendar", which is created if it is
                        ' missing. The data is not replaced, so repeated calls add duplicates
                        ' unless the table has a primary key that lets matching rows be refreshed.
                        sdaDataAdapter.Fill(dsDataSet, "Calendar")
                    End Using
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                ' ThreadAbortException must be caught before the general handler below. Otherwise
                ' it would be wrapped in an ApplicationException instead of propagating unchanged.
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                ' Every Fill variant uses the prefix "clsDbCalendar.Fill". The original exception
                ' is kept as InnerException for diagnosis.
                Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill data to given DataSet from database.
    ''' </summary>
    ''' <param name="dsDataSet">[IN][OUT] DataSet to which to add retrieved records</param>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="intCalendarID">[IN] CalendarID for which to retrieve the record from table.</param>
    ''' <remarks>
    ''' In dsDataSet in DataTable "Calendar" will be retrieved records.
    ''' For available columns and their meaning in data table "Calendar" @see clsDbCalendar .
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal intCalendarID As Integer)
        ' Loads at most the rows that match one CalendarID, on an open connection without a
        ' transaction.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String

                strSQL = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

                ' No transaction is set here, so scConnection must have no pending local
                ' transaction. Otherwise ADO.NET refuses to run the command.
                Using scmdSelect As New SqlCommand(strSQL, scConnection)
                    scmdSelect.CommandTimeout = 60
                    ' The Integer argument makes AddWithValue send @CalendarID as an int. If no
                    ' row has this id, nothing is added and no error is raised.
                    scmdSelect.Parameters.AddWithValue("@CalendarID", intCalendarID)
                    Using sdaDataAdapter As New SqlDataAdapter(scmdSelect)
                        sdaDataAdapter.Fill(dsDataSet, "Calendar")
                    End Using
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Fill data to given DataSet from database.
    ''' </summary>
    ''' <param name="dsDataSet">[IN][OUT] DataSet to which to add retrieved records</param>
    ''' <param name="strOrderBy">[IN] Column(s) by which to order records or "" if no ordering should be applied</param>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="intCalendarID">[IN] CalendarID for which to retrieve the record from table.</param>
    ''' <remarks>
    ''' In dsDataSet in DataTable "Calendar" will be retrieved records.
    ''' For available columns and their meaning in data table "Calendar" @see clsDbCalendar .
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intCalendarID As Integer)
        ' This is the same as the CalendarID Fill, with an optional ORDER BY added.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String

                strSQL = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"
                If strOrderBy <> "" Then
                    ' The sort applies only to the rows that match this CalendarID. strOrderBy is
                    ' appended as given, and Nothing or "" skips it.
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scmdSelect As New SqlCommand(strSQL, scConnection)
                    scmdSelect.CommandTimeout = 60
                    scmdSelect.Parameters.AddWithValue("@CalendarID", intCalendarID)
                    Using sdaDataAdapter As New SqlDataAdapter(scmdSelect)
                        sdaDataAdapter.Fill(dsDataSet, "Calendar")
                    End Using
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
#End Region

#Region "transactional functions"
    ''' <summary>
    ''' Fill data to given DataSet from database.
    ''' </summary>
    ''' <param name="dsDataSet">[IN][OUT] DataSet to which to add retrieved records</param>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="stTransaction">[IN] Database transaction object to enroll database command(s) to.</param>
    ''' <remarks>
    ''' In dsDataSet in DataTable "Calendar" will be retrieved records.
    ''' For available columns and their meaning in data table "Calendar" @see clsDbCalendar .
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Loads every Calendar row within the caller's transaction, with no filter.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String

                strSQL = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                ' stTransaction must belong to scConnection. If it is Nothing, the command runs
                ' outside any transaction, which is only allowed when none is pending on the
                ' connection.
                Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdSelect.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlDataAdapter(scmdSelect)
                        sdaDataAdapter.Fill(dsDataSet, "Calendar")
                    End Using
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Fill data to given DataSet from database and optionally order them.
    ''' </summary>
    ''' <param name="dsDataSet">[IN][OUT] DataSet to which to add retrieved records</param>
    ''' <param name="strOrderBy">[IN] Column by which to order records or "" if no ordering should be applied</param>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="stTransaction">[IN] Database transaction object to enroll database command(s) to.</param>
    ''' <remarks>
    ''' In dsDataSet in DataTable "Calendar" will be retrieved records.
    ''' For available columns and their meaning in data table "Calendar" @see clsDbCalendar .
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Loads every Calendar row within the caller's transaction, optionally sorted by
        ' strOrderBy as given.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String

                strSQL = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
                If strOrderBy <> "" Then
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdSelect.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlDataAdapter(scmdSelect)
                        sdaDataAdapter.Fill(dsDataSet, "Calendar")
                    End Using
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Fill data to given DataSet from database.
    ''' </summary>
    ''' <param name="dsDataSet">[IN][OUT] DataSet to which to add retrieved records</param>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="stTransaction">[IN] Database transaction object to enroll database command(s) to.</param>
    ''' <param name="aspParams">[IN] Optional parameters to use for searching records.
    ''' For all types '=' is used</param>
    ''' <remarks>
    ''' In dsDataSet in DataTable "Calendar" will be retrieved records.
    ''' For available columns and their meaning in data table "Calendar" @see clsDbCalendar .
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Filters within the caller's transaction, using '=' for every parameter type.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String, aspParam As SqlParameter
                Dim colWhere As New List(Of String)

                strSQL = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' This overload always uses '=', even for strings, so a % in a string value is
                    ' matched literally rather than as a wildcard.
                    colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next

                If colWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                End If

                Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdSelect.CommandTimeout = 60
                    scmdSelect.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scmdSelect)
                        sdaDataAdapter.Fill(dsDataSet, "Calendar")
                    End Using
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Fill data to given DataSet from database and optionally order them.
    ''' </summary>
    ''' <param name="dsDataSet">[IN][OUT] DataSet to which to add retrieved records</param>
    ''' <param name="strOrderBy">[IN] Column by which to order records or "" if no ordering should be applied</param>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="stTransaction">[IN] Database transaction object to enroll database command(s) to.</param>
    ''' <param name="aspParams">[IN] Optional parameters to use for searching records.
    ''' For all types '=' is used</param>
    ''' <remarks>
    ''' In dsDataSet in DataTable "Calendar" will be retrieved records.
    ''' For available columns and their meaning in data table "Calendar" @see clsDbCalendar .
    ''' </remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Filters within the caller's transaction using '=' only, then applies the optional sort.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String, aspParam As SqlParameter
                Dim colWhere As New List(Of String)

                strSQL = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' This overload always uses '=', even for strings, so a % in a string value is
                    ' matched literally.
                    colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next

                If colWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                End If

                If strOrderBy <> "" Then
                    ' The sort is appended after the WHERE clause, because T-SQL requires ORDER BY
                    ' to come last.
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdSelect.CommandTimeout = 60
                    scmdSelect.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scmdSelect)
                        sdaDataAdapter.Fill(dsDataSet, "Calendar")
                    End Using
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Fill data to given DataSet from database.
    ''' </summary>
    ''' <param name="dsDataSet">[IN][OUT] DataSet to which to add retrieved records</param>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="stTransaction">[IN] Database transaction object to enroll database command(s) to.</param>
    ''' <param name="aspParams">[IN] Optional parameters to use for searching records.
    ''' For strings LIKE is used (e.g. wildcards % can be used) and for all other types '=' is used</param>
    ''' <remarks>
    ''' In dsDataSet in DataTable "Calendar" will be retrieved records.
    ''' For available columns and their meaning in data table "Calendar" @see clsDbCalendar .
    ''' </remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Filters within the caller's transaction, with LIKE for strings and '=' for other types.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String, aspParam As SqlParameter
                Dim colWhere As New List(Of String)

                strSQL = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Only a String value switches to LIKE, so % and _ in it act as wildcards.
                    ' Every other value type is compared with '='.
                    If TypeOf aspParam.Value Is String Then
                        colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next

                If colWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                End If

                Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdSelect.CommandTimeout = 60
                    scmdSelect.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scmdSelect)
                        sdaDataAdapter.Fill(dsDataSet, "Calendar")
                    End Using
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill data to given DataSet from database.
    ''' </summary>
    ''' <param name="dsDataSet">[IN][OUT] DataSet to which to add retrieved records</param>
    ''' <param name="strOrderBy">[IN] Column(s) by which to order records or "" if no ordering should be applied</param>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="stTransaction">[IN] Database transaction object to enroll database command(s) to.</param>
    ''' <param name="aspParams">[IN] Optional parameters to use for searching records.
    ''' For strings LIKE is used (e.g. wildcards % can be used) and for all other types '=' is used</param>
    ''' <remarks>
    ''' In dsDataSet in DataTable "Calendar" will be retrieved records.
    ''' For available columns and their meaning in data table "Calendar" @see clsDbCalendar .
    ''' </remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Filters within the caller's transaction, with LIKE for strings and '=' for other types,
        ' then applies the optional sort.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String, aspParam As SqlParameter
                Dim colWhere As New List(Of String)

                strSQL = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Only a String value switches to LIKE, so % and _ in it act as wildcards.
                    ' Every other value type is compared with '='.
                    If TypeOf aspParam.Value Is String Then
                        colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next

                If colWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                End If

                If strOrderBy <> "" Then
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdSelect.CommandTimeout = 60
                    scmdSelect.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scmdSelect)
                        sdaDataAdapter.Fill(dsDataSet, "Calendar")
                    End Using
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Fill data to given DataSet from database.
    ''' </summary>
    ''' <param name="dsDataSet">[IN][OUT] DataSet to which to add retrieved records</param>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="stTransaction">[IN] Database transaction object to enroll database command(s) to.</param>
    ''' <param name="intCalendarID">[IN] CalendarID for which to retrieve the record from table.</param>
    ''' <remarks>
    ''' In dsDataSet in DataTable "Calendar" will be retrieved records.
    ''' For available columns and their meaning in data table "Calendar" @see clsDbCalendar .
    ''' </remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCalendarID As Integer)
        ' Loads the rows for one CalendarID within the caller's transaction.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String

                strSQL = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

                Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdSelect.CommandTimeout = 60
                    scmdSelect.Parameters.AddWithValue("@CalendarID", intCalendarID)
                    Using sdaDataAdapter As New SqlDataAdapter(scmdSelect)
                        sdaDataAdapter.Fill(dsDataSet, "Calendar")
                    End Using
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

#End Region

#Region "non-transactional functions"
    ''' <summary>
    ''' Delete data from database.
    ''' </summary>
    ''' <param name="intCalendarID">[IN] CalendarID identifying the record to be deleted.</param>
    ''' <remarks>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal intCalendarID As Integer)
        ' Opens its own connection, so the delete commits by itself and can't take part in a
        ' caller's transaction.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [Calendar] WHERE [CalendarID] = @CalendarID"

                ' The connection comes from g_strConnectionString. The Using block closes it even
                ' when the command throws.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmdDelete As New SqlCommand(strSQL, scConnection)
                        scmdDelete.CommandTimeout = 60
                        scmdDelete.Parameters.AddWithValue("@CalendarID", intCalendarID)
                        ' A CalendarID that matches no row deletes nothing, and no error is
                        ' raised.
                        scmdDelete.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ' ThreadAbortException is rethrown unchanged before the general handler can wrap
                ' it.
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Delete: Error deleting data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Delete data from database.
    ''' </summary>
    ''' <param name="aspParams">[IN] Optional parameters to use for searching records.
    ''' For all types '=' is used</param>
    ''' <remarks>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        ' Opens its own connection and deletes every row that matches all parameters with '='.
        ' Strings are compared exactly, not with LIKE.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String, aspParam As SqlParameter
                Dim colWhere As New List(Of String)

                ' With no parameters no WHERE clause is added, so this statement deletes every row
                ' in the Calendar table.
                strSQL = "DELETE FROM [Calendar]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before the parameter names are checked. A bad name
                    ' throws with the connection open, and the Using block then closes it.
                    scConnection.Open()

                    For Each aspParam In aspParams
                        If Not aspParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                        End If
                        ' The column name is the parameter name without its '@', so each name must
                        ' match a Calendar column.
                        colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    Next

                    If colWhere.Count > 0 Then
                        strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                    End If

                    Using scmdDelete As New SqlCommand(strSQL, scConnection)
                        scmdDelete.CommandTimeout = 60
                        scmdDelete.Parameters.AddRange(aspParams)
                        scmdDelete.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Delete: Error deleting data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
#End Region

#Region "transactional functions"
    ''' <summary>
    ''' Delete data from database.
    ''' </summary>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="intCalendarID">[IN] CalendarID identifying the record to be deleted.</param>
    ''' <remarks>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal intCalendarID As Integer)
        ' Runs on the caller's open connection without a transaction, so no local transaction may
        ' be pending on it.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [Calendar] WHERE [CalendarID] = @CalendarID"

                ' No transaction is set here. If scConnection has a pending local transaction,
                ' ADO.NET rejects the command.
                Using scmdDelete As New SqlCommand(strSQL, scConnection)
                    scmdDelete.CommandTimeout = 60
                    scmdDelete.Parameters.AddWithValue("@CalendarID", intCalendarID)
                    scmdDelete.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                ' Every Delete variant uses the prefix "clsDbCalendar.Delete" and keeps the
                ' original exception as InnerException.
                Throw New ApplicationException("clsDbCalendar.Delete: Error deleting data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Delete data from database.
    ''' </summary>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="aspParams">[IN] Optional parameters to use for searching records.
    ''' For all types '=' is used</param>
    ''' <remarks>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Deletes by '=' filter on the caller's open connection, which must have no pending
        ' transaction.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String, aspParam As SqlParameter
                Dim colWhere As New List(Of String)

                ' With no parameters no WHERE clause is added, so this statement deletes every row
                ' in the Calendar table.
                strSQL = "DELETE FROM [Calendar]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next

                If colWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                End If

                Using scmdDelete As New SqlCommand(strSQL, scConnection)
                    scmdDelete.CommandTimeout = 60
                    ' The caller's parameter objects are attached here, and each SqlParameter can
                    ' belong to only one command. A name check that fails above is wrapped by the
                    ' outer handler.
                    scmdDelete.Parameters.AddRange(aspParams)
                    scmdDelete.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Delete: Error deleting data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Delete data from database.
    ''' </summary>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="stTransaction">[IN] Database transaction object to enroll database command(s) to.</param>
    ''' <param name="intCalendarID">[IN] CalendarID identifying the record to be deleted.</param>
    ''' <remarks>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCalendarID As Integer)
        ' Deletes the row for one CalendarID inside stTransaction, so the caller decides whether
        ' it commits or rolls back.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [Calendar] WHERE [CalendarID] = @CalendarID"

                ' stTransaction must belong to scConnection.
                Using scmdDelete As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdDelete.CommandTimeout = 60
                    scmdDelete.Parameters.AddWithValue("@CalendarID", intCalendarID)
                    scmdDelete.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Delete: Error deleting data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Delete data from database.
    ''' </summary>
    ''' <param name="scConnection">[IN] Database connection to use. Must be already open.</param>
    ''' <param name="stTransaction">[IN] Database transaction object to enroll database command(s) to.</param>
    ''' <param name="aspParams">[IN] Optional parameters to use for searching records.
    ''' For all types '=' is used</param>
    ''' <remarks>
    ''' </remarks>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        ' Deletes by '=' filter inside stTransaction. The rows are removed only when the caller
        ' commits.
        Using objTrace As New TraceObject
            Try

                Dim strSQL As String, aspParam As SqlParameter
                Dim colWhere As New List(Of String)

                ' With no parameters no WHERE clause is added, so this statement deletes every row
                ' in the Calendar table. When run inside stTransaction, a rollback restores the
                ' rows.
                strSQL = "DELETE FROM [Calendar]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    colWhere.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next

                If colWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(colWhere.ToArray, " AND ")
                End If

                Using scmdDelete As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmdDelete.CommandTimeout = 60
                    scmdDelete.Parameters.AddRange(aspParams)
                    scmdDelete.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbCalendar.Delete: Error deleting data from table ""Calendar"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
#End Region

End Class
