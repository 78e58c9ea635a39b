' Builds and runs read-only SELECT queries against the PosKitItem table over a caller-supplied
' SqlConnection, returning either a filled clsDsPosKitItem dataset or a single clsDrPosKitItem
' row. Every query selects the same thirteen columns. Filtered overloads turn each SqlParameter
' name into a column condition joined into a WHERE clause with AND, the Like variants switch
' string-valued parameters to LIKE, and the Sort variants append an ORDER BY that CheckOrderBy6
' must accept first. Nothing here opens or closes the connection explicitly: Fill opens a closed
' connection for the call and closes it again, and leaves an open one open. Only the GetDataRow
' overloads take a transaction, and failures other than thread aborts are rethrown wrapped in an
' ApplicationException that keeps the original as InnerException.
Imports Valtatia

Partial Public NotInheritable Class clsDbPosKitItem

    ''' <summary>
    ''' Loads every row of PosKitItem with no filter and no order, so row order is whatever the
    ''' server returns. An empty table yields a dataset whose PosKitItem table has no rows rather
    ''' than an error.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsPosKitItem
        ' The Using block disposes the TraceObject on both normal return and exception, and each
        ' Catch hands the error to its Exception method before leaving.
        Using ptTiming As New TraceObject
            Try
                ' Get records
                Const strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Raises the limit from the SqlCommand default of 30 seconds to 60. A slower
                    ' query still fails with a timeout, which the general Catch below wraps.
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill dataset --------------------------------------------
                        GetDataSet = New clsDsPosKitItem
                        ' Fill maps the result into the dataset's table named "PosKitItem" and
                        ' creates that table if the dataset has none by that name.
                        sdaAdapter.Fill(GetDataSet, "PosKitItem")
                    End Using
                End Using
            Catch expError As Threading.ThreadAbortException
                ' A thread abort is passed to the TraceObject and then rethrown unchanged rather
                ' than wrapped, so callers still see ThreadAbortException itself.
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ' Any other failure, such as a connection or SQL error, is reported and then
                ' replaced by an ApplicationException naming the table, with the original kept as
                ' InnerException.
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same as the unfiltered load but sorted. strOrderBy must pass CheckOrderBy6, and Nothing is
    ''' rejected.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsPosKitItem
        Using ptTiming As New TraceObject
            Try
                ' Get records
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] ORDER BY " & CheckOrderBy6(strOrderBy)
                ' CheckOrderBy6 runs while strSQL is built, inside the Try, so its
                ' ArgumentNullException or ArgumentException for a bad sort reaches the caller
                ' wrapped in ApplicationException.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill dataset --------------------------------------------
                        GetDataSetSort = New clsDsPosKitItem
                        sdaAdapter.Fill(GetDataSetSort, "PosKitItem")
                    End Using
                End Using
            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ParamArray ByVal aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
        Using ptTiming As New TraceObject
            Try
                ' Init SQL
                Dim aspParamList As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' Build criteria list
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' Names without the leading @ are rejected before any SQL runs, and a
                    ' parameter with an empty name fails here too. Because this throw is inside
                    ' the Try, the caller receives it wrapped a second time by the general Catch.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes @ from both ends of the name, so @PosKitItemQty yields the
                    ' bracketed column [PosKitItemQty] while the untrimmed name stays as the
                    ' placeholder.
                    aspParamList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                ' Add criteria
                If (aspParamList.Count > 0) Then
                    ' Join places AND between the conditions, so a row must meet all of them. A
                    ' single parameter gives a WHERE with one condition and no AND.
                    strSQL += " WHERE " & Join(aspParamList.ToArray(), " AND ")
                End If

                ' Load data table
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The same parameter objects are attached so each placeholder in the WHERE
                    ' text finds its value. Values travel as parameters and are never spliced into
                    ' the SQL text.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill data set with data table
                        GetDataSet = New clsDsPosKitItem
                        sdaAdapter.Fill(GetDataSet, "PosKitItem")
                    End Using
                End Using

            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the parameter overload of GetDataSet with a checked ORDER
    ''' BY. The ORDER BY is appended after the WHERE, as SQL requires, and is added even when no
    ''' parameters are given.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ParamArray ByVal aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
        Using ptTiming As New TraceObject
            Try
                ' Init SQL
                Dim aspParamList As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' Build criteria list
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aspParamList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                ' Add criteria
                If (aspParamList.Count > 0) Then
                    ' With no parameters this step is skipped, and the sort applies to the whole
                    ' table.
                    strSQL += " WHERE " & Join(aspParamList.ToArray(), " AND ")
                End If

                ' Add sort
                strSQL += " ORDER BY " & CheckOrderBy6(strOrderBy)

                ' Load data table
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill data set with data table
                        GetDataSetSort = New clsDsPosKitItem
                        sdaAdapter.Fill(GetDataSetSort, "PosKitItem")
                    End Using
                End Using

            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ParamArray ByVal aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
        Using ptTiming As New TraceObject
            Try
                ' Init SQL
                Dim aspParamList As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' Build criteria list
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test looks at the runtime type of Value, not at SqlDbType or DbType. A
                    ' parameter meant for a text column but holding DBNull.Value is therefore
                    ' compared with =.
                    If (TypeOf (spParam.Value) Is String) Then
                        aspParamList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aspParamList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Add criteria
                If (aspParamList.Count > 0) Then
                    strSQL += " WHERE " & Join(aspParamList.ToArray(), " AND ")
                End If

                ' Load data table
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Values are attached as supplied, so the caller's wildcard characters reach
                    ' LIKE unchanged. A value of "%" matches every non-null value of that column.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill data set with data table
                        GetDataSetLike = New clsDsPosKitItem
                        sdaAdapter.Fill(GetDataSetLike, "PosKitItem")
                    End Using
                End Using

            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same LIKE-or-equality filter as GetDataSetLike and appends a CheckOrderBy6-checked
    ''' ORDER BY after the WHERE.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ParamArray ByVal aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
        Using ptTiming As New TraceObject
            Try
                ' Init SQL
                Dim aspParamList As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' Build criteria list
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If (TypeOf (spParam.Value) Is String) Then
                        aspParamList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aspParamList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Add criteria
                If (aspParamList.Count > 0) Then
                    strSQL += " WHERE " & Join(aspParamList.ToArray(), " AND ")
                End If

                ' Add sort
                strSQL += " ORDER BY " & CheckOrderBy6(strOrderBy)

                ' Load data table
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill data set with data table
                        GetDataSetLikeSort = New clsDsPosKitItem
                        sdaAdapter.Fill(GetDataSetLikeSort, "PosKitItem")
                    End Using
                End Using

            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the rows whose PosKitItemID equals the given Guid into a dataset. A Guid with no match
    ''' leaves the PosKitItem table empty rather than raising an error.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosKitItemID As System.Guid) As clsDsPosKitItem
        Using ptTiming As New TraceObject
            Try
                ' Get records
                Const strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid value, so the
                    ' key is sent typed rather than as text.
                    scCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill dataset --------------------------------------------
                        GetDataSet = New clsDsPosKitItem
                        sdaAdapter.Fill(GetDataSet, "PosKitItem")
                    End Using
                End Using
            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same key lookup as the Guid overload of GetDataSet, with a CheckOrderBy6-checked
    ''' ORDER BY appended after the WHERE.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosKitItemID As System.Guid) As clsDsPosKitItem
        Using ptTiming As New TraceObject
            Try
                ' Get records
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID ORDER BY " & CheckOrderBy6(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill dataset --------------------------------------------
                        GetDataSetSort = New clsDsPosKitItem
                        sdaAdapter.Fill(GetDataSetSort, "PosKitItem")
                    End Using
                End Using
            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same key query as the Guid overload of GetDataSet and differs only in the method
    ''' name inside the wrapped error message. It still returns a dataset, so callers read the row,
    ''' if any, from its PosKitItem table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosKitItemID As System.Guid) As clsDsPosKitItem
        Using ptTiming As New TraceObject
            Try
                ' Get records
                Const strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill dataset --------------------------------------------
                        GetRecord = New clsDsPosKitItem
                        sdaAdapter.Fill(GetRecord, "PosKitItem")
                    End Using
                End Using
            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetRecord: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the equality filter the same way as the parameter overload of GetDataSet and returns
    ''' a full dataset. Every matching row is kept, not just the first.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
        Using ptTiming As New TraceObject
            Try
                ' Init SQL
                Dim aspParamList As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' Build criteria list
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aspParamList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                ' Add criteria
                If (aspParamList.Count > 0) Then
                    strSQL += " WHERE " & Join(aspParamList.ToArray(), " AND ")
                End If

                ' Load data table
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill data set with data table
                        GetRecord = New clsDsPosKitItem
                        sdaAdapter.Fill(GetRecord, "PosKitItem")
                    End Using
                End Using

            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetRecord: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the equality-or-LIKE filter as in GetDataSetLike, but wraps errors under the
    ''' GetRecord name.
    ''' </summary>
    Friend Shared Function GetRecordLike(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
        Using ptTiming As New TraceObject
            Try
                ' Init SQL
                Dim aspParamList As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' Build criteria list
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If (TypeOf (spParam.Value) Is String) Then
                        aspParamList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aspParamList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Add criteria
                If (aspParamList.Count > 0) Then
                    strSQL += " WHERE " & Join(aspParamList.ToArray(), " AND ")
                End If

                ' Load data Table
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill data set with data table
                        GetRecordLike = New clsDsPosKitItem
                        sdaAdapter.Fill(GetRecordLike, "PosKitItem")
                    End Using
                End Using

            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetRecord: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the unfiltered query under the caller's transaction and returns only the first row, or
    ''' Nothing when the table is empty. With no ORDER BY, the server decides which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDrPosKitItem
        Using ptTiming As New TraceObject
            Dim drData As clsDrPosKitItem = Nothing
            Try
                ' Get records
                Const strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                ' Passing stTransaction lets the command run on a connection with a pending local
                ' transaction, which SqlCommand otherwise refuses.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtData As New clsDtPosKitItem
                            ' Fill without a table name loads straight into the typed
                            ' clsDtPosKitItem table.
                            sdaAdapter.Fill(dtData)
                            ' When no rows are found, drData keeps its initial Nothing, and that
                            ' Nothing is what the method returns.
                            If (dtData.Rows.Count > 0) Then
                                ' Get first row
                                drData = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
            ' The return sits after the Try so the no-row and found-row paths both leave through
            ' one point. Error paths never reach it because they rethrow.
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Filters with the same equality conditions as the parameter overload of GetDataSet, inside
    ''' the caller's transaction. It returns the first matching row, or Nothing when none match.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosKitItem
        Using ptTiming As New TraceObject
            Dim drData As clsDrPosKitItem = Nothing
            Try
                ' Init SQL
                Dim aspParamList As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                ' Build criteria list
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aspParamList.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next

                ' Add criteria
                If (aspParamList.Count > 0) Then
                    strSQL += " WHERE " & Join(aspParamList.ToArray(), " AND ")
                End If

                ' Load data table
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtData As New clsDtPosKitItem
                            sdaAdapter.Fill(dtData)
                            ' Only row 0 is returned and any further matches are dropped;
                            ' GetRecord or GetDataSet return all of them.
                            If (dtData.Rows.Count > 0) Then
                                ' Get first row
                                drData = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch expError As Threading.ThreadAbortException
                ptTiming.Exception(expError)
                Throw
            Catch expError As Exception
                ptTiming.Exception(expError)
                ' Throw the error
                Throw New ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & expError.Message, expError)
            End Try
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Validates a comma-separated ORDER BY list and returns the caller's string unchanged, so the
    ''' exact text that passed the checks goes into the SQL. Each term must name a known column,
    ''' optionally prefixed with PosKitItem. or [PosKitItem]., optionally bracketed, and optionally
    ''' followed by ASC or DESC.
    ''' </summary>
    Private Shared Function CheckOrderBy6(ByVal strOrderBy As String) As String
        ' ArgumentNullException is raised before Split is reached, and the public loaders pass it
        ' on wrapped in ApplicationException.
        If (strOrderBy Is Nothing) Then
            Throw New ArgumentNullException("strOrderBy")
        End If
        ' The allowed names are the thirteen selected columns, spelled exactly as in the SELECT
        ' lists above, including PosKitItmeAllowInterchange. Keep this list in step with those
        ' queries when a column is added or renamed.
        Dim astrColumns() As String = {"PosKitItemID", "PosKitID", "ProductCode", "ProductCategoryID", "ProductTypeID", "ProductLocationID", "ProductGrade", "PosKitItemQty", "PosKitItemTolerance", "PosKitItmeAllowInterchange", "PosKitItemIsActive", "PosKitItemCreated", "PosKitItemModified"}
        ' An empty string, a trailing comma or a doubled comma each yields an empty term, which
        ' fails the part count check below.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' Splitting on spaces, tabs and line breaks with empty entries removed lets several
            ' blanks separate column and direction. For example, " ProductCode   DESC" gives the
            ' two parts ProductCode and DESC.
            Dim astrParts() As String = strTerm.Trim().Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            ' Zero parts means an empty term. Three or more, such as "ProductCode DESC X", cannot
            ' be a column plus a direction.
            If (astrParts.Length < 1 OrElse astrParts.Length > 2) Then
                Throw New ArgumentException("Invalid sort expression: " & strOrderBy, "strOrderBy")
            End If
            ' Only the column part is normalized in the steps below; the direction in astrParts(1)
            ' is checked separately.
            Dim strColumn As String = astrParts(0)
            ' Prefix matching ignores case, so [poskititem].ProductCode is also stripped to
            ' ProductCode.
            If (strColumn.StartsWith("[PosKitItem].", StringComparison.OrdinalIgnoreCase)) Then
                strColumn = strColumn.Substring("[PosKitItem].".Length)
            ElseIf (strColumn.StartsWith("PosKitItem.", StringComparison.OrdinalIgnoreCase)) Then
                strColumn = strColumn.Substring("PosKitItem.".Length)
            End If
            ' The Length > 2 test keeps "[]" from becoming an empty name, so it fails the lookup
            ' instead. For example, [PosKitItem].[PosKitItemQty] loses its prefix above and its
            ' brackets here, leaving PosKitItemQty.
            If (strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]")) Then
                strColumn = strColumn.Substring(1, strColumn.Length - 2)
            End If
            ' The lookup ignores case. A name with only one bracket, or one qualified by any other
            ' table, fails here, and the message shows the term as the caller wrote it.
            If (Not Array.Exists(astrColumns, Function(strName As String) String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase))) Then
                Throw New ArgumentException("Invalid sort column: " & astrParts(0), "strOrderBy")
            End If
            ' The direction is optional, but when present it must be ASC or DESC in any case. A
            ' different second word, such as ASCENDING, is rejected.
            If (astrParts.Length = 2 AndAlso Not (String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase))) Then
                Throw New ArgumentException("Invalid sort direction: " & astrParts(1), "strOrderBy")
            End If
        Next
        ' Every term has passed by this point, so the original text is returned with its own
        ' spacing and casing.
        Return strOrderBy
    End Function

End Class
