Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosOnSpecial

#Region "Get Data Table(s)"


    ''' <summary>
    ''' Retrieves a PosOnSpecial datatable object from the database with a custom ORDER BY clause.
    ''' </summary>
    ''' <param name="strOrderBy">The custom ORDER BY clause.</param>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="aspParams">The parameters to be used to retrieve the datatable object.</param>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosOnSpecial

        ' All filters are joined with AND. A String value is matched with LIKE and any other value
        ' with =, and the result is sorted by BuildOrderBy. An empty parameter list returns every
        ' row.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                Dim asWhereClause As New List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each spParam As SqlParameter In aspParams
                    ' The column name is taken from the parameter name, so each name must be "@"
                    ' followed by a PosOnSpecial column, such as @ProductCode. An unnamed
                    ' parameter fails this check. This exception is raised inside the Try, so
                    ' callers receive it wrapped in the ApplicationException below.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'If value is a string, we use LIKE, otherwise '='
                    If TypeOf spParam.Value Is String Then
                        ' Trim removes "@" from both ends of the name. With a String value the
                        ' caller supplies any wildcards: "AB%" matches codes starting with AB,
                        ' while "AB" matches only AB.
                        asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Any non-String value, including DBNull, is compared with =. Under the
                        ' default ANSI_NULLS setting, = against NULL matches no rows.
                        asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWhereClause.Count > 0 Then
                    ' Example: @ProductCode = "AB%" and @Enabled = True give "WHERE [ProductCode]
                    ' LIKE @ProductCode AND [Enabled] = @Enabled".
                    strSQL &= " WHERE " & Join(asWhereClause.ToArray(), " AND ")
                End If

                ' BuildOrderBy runs before any command is created, so a bad clause fails without
                ' touching the database.
                strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Assign the parameters collection.
                    scCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one parameter collection, and these caller
                    ' objects stay attached to this command. The same instances cannot be passed
                    ' to a later call, so build new parameters for each call.
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetDataTableLikeSort = New clsDtPosOnSpecial
                        ' Fill opens scConnection if it is closed and closes it again afterwards.
                        ' A non-null stTransaction must belong to scConnection, or the command
                        ' throws.
                        sdaAdapter.Fill(GetDataTableLikeSort)

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                ' This catch must stay ahead of the general one, or the abort would be wrapped in
                ' an ApplicationException. The runtime re-raises a ThreadAbortException at the end
                ' of any catch anyway.
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                ' The inner exception keeps the original error, such as a SqlException or the
                ' parameter-name check above, and its message is repeated after the prefix.
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of objPerformanceTrace object.

    End Function

    ''' <summary>
    ''' Retrieves a PosOnSpecial datatable object from the database.
    ''' </summary>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="intID">The ID of the PosOnSpecial record to be retrieved.</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer) As clsDtPosOnSpecial

        ' Filters on [ID] with an Integer value, so there is no LIKE path here. An unmatched ID
        ' returns an empty table, not Nothing.
        Using objPerformanceTrace As New modPerformance.TraceObject


            Try

                'Construct the SQL statement.
                Dim strSQL As String
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] WHERE [ID] = @ID"

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Assign the parameters collection.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@ID", intID)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetDataTable = New clsDtPosOnSpecial
                        sdaAdapter.Fill(GetDataTable)

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of objPerformanceTrace object.

    End Function

    ''' <summary>
    ''' Retrieves a PosOnSpecial datatable object from the database with a custom ORDER BY clause.
    ''' </summary>
    ''' <param name="strOrderBy">The custom ORDER BY clause.</param>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="intID">The ID of the PosOnSpecial record to be retrieved.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer) As clsDtPosOnSpecial

        ' Same ID filter as GetDataTable. BuildOrderBy still runs, so an invalid clause throws
        ' even when no row matches.
        Using objPerformanceTrace As New modPerformance.TraceObject


            Try

                'Construct the SQL statement.
                Dim strSQL As String
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] WHERE [ID] = @ID"
                ' ORDER BY must follow the WHERE clause, so it is appended last.
                strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Assign the parameters collection.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@ID", intID)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetDataTableSort = New clsDtPosOnSpecial
                        sdaAdapter.Fill(GetDataTableSort)

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of objPerformanceTrace object.

    End Function
#End Region

#Region "Get Data Set"

    ''' <summary>
    ''' Retrieves a PosOnSpecial dataset from the database.
    ''' </summary>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosOnSpecial

        ' No column is filtered, so rows flagged IsDeleted or not Enabled are returned too.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Assign the parameters collection.
                    scCommand.CommandTimeout = 60

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetDataSet = New clsDsPosOnSpecial
                        ' Rows go to the dataset table named "PosOnSpecial". If the dataset has no
                        ' table of that name, Fill creates one.
                        sdaAdapter.Fill(GetDataSet, "PosOnSpecial")

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of the objPerformanceTrace object.

    End Function

    ''' <summary>
    ''' Retrieves a PosOnSpecial dataset from the database with a custom ORDER BY clause.
    ''' </summary>
    ''' <param name="strOrderBy">The custom ORDER BY clause.</param>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosOnSpecial

        ' Unfiltered, like GetDataSet, but sorted by BuildOrderBy; a null or empty clause throws.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Assign the parameters collection.
                    scCommand.CommandTimeout = 60

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetDataSetSort = New clsDsPosOnSpecial
                        sdaAdapter.Fill(GetDataSetSort, "PosOnSpecial")

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of the objPerformanceTrace object.

    End Function

    ''' <summary>
    ''' Retrieves a PosOnSpecial dataset from the database.
    ''' </summary>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="aspParams">The parameters to be used to retrieve the dataset.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial

        ' Every parameter is compared with =, even String values; GetDataSetLike does pattern
        ' matching.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                Dim asWhereClause As New List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Unlike the Like methods, a String such as "AB%" is matched literally here,
                    ' percent sign included.
                    asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If asWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClause.ToArray(), " AND ")
                End If

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Assign the parameters collection.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetDataSet = New clsDsPosOnSpecial
                        sdaAdapter.Fill(GetDataSet, "PosOnSpecial")

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of the objPerformanceTrace object.

    End Function

    ''' <summary>
    ''' Retrieves a PosOnSpecial dataset from the database with a custom ORDER BY clause.
    ''' </summary>
    ''' <param name="strOrderBy">The custom ORDER BY clause.</param>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="aspParams">The parameters to be used to retrieve the dataset.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial

        ' Same = filtering as the GetDataSet parameter overload, followed by the ORDER BY.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                Dim asWhereClause As New List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If asWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClause.ToArray(), " AND ")
                End If
                ' Appended after WHERE, which SQL requires.
                strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Assign the parameters collection.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetDataSetSort = New clsDsPosOnSpecial
                        sdaAdapter.Fill(GetDataSetSort, "PosOnSpecial")

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of the objPerformanceTrace object.

    End Function

    ''' <summary>
    ''' Retrieves a PosOnSpecial dataset from the database.
    ''' </summary>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="aspParams">The parameters to be used to retrieve the dataset.</param>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial

        ' Same LIKE-or-= rule as GetDataTableLikeSort, returned as a dataset and unsorted.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                Dim asWhereClause As New List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'If value is a string, we use LIKE, otherwise '='
                    If TypeOf spParam.Value Is String Then
                        asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClause.ToArray(), " AND ")
                End If

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Assign the parameters collection.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetDataSetLike = New clsDsPosOnSpecial
                        sdaAdapter.Fill(GetDataSetLike, "PosOnSpecial")

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of the objPerformanceTrace object.

    End Function

    ''' <summary>
    ''' Retrieves a PosOnSpecial dataset from the database with a custom ORDER BY clause.
    ''' </summary>
    ''' <param name="strOrderBy">The custom ORDER BY clause.</param>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="aspParams">The parameters to be used to retrieve the dataset.</param>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial

        ' Same LIKE-or-= rule as GetDataSetLike, plus the ORDER BY from BuildOrderBy.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                Dim asWhereClause As New List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'If value is a string, we use LIKE, otherwise '='
                    If TypeOf spParam.Value Is String Then
                        asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClause.ToArray(), " AND ")
                End If
                strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Assign the parameters collection.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetDataSetLikeSort = New clsDsPosOnSpecial
                        sdaAdapter.Fill(GetDataSetLikeSort, "PosOnSpecial")

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of the objPerformanceTrace object.

    End Function

    ''' <summary>
    ''' Retrieves a PosOnSpecial dataset from the database.
    ''' </summary>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="intID">The ID of the PosOnSpecial record to be retrieved.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer) As clsDsPosOnSpecial

        ' An unmatched ID gives a dataset whose PosOnSpecial table has no rows.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] WHERE [ID] = @ID"

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Assign the parameters collection.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@ID", intID)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetDataSet = New clsDsPosOnSpecial
                        sdaAdapter.Fill(GetDataSet, "PosOnSpecial")

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of the objPerformanceTrace object.

    End Function

#End Region

#Region "Get Record"

    ''' <summary>
    ''' Retrieves the first matching PosOnSpecial record in the table.
    ''' </summary>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="intID">The ID of the PosOnSpecial record to be retrieved.</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer) As clsDsPosOnSpecial

        ' Every row with this ID is loaded, and nothing limits the result to one row. Callers
        ' wanting the first record read row 0 and must handle an empty table.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] WHERE [ID] = @ID"

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Add the parameters.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@ID", intID)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the dataset.
                        GetRecord = New clsDsPosOnSpecial
                        sdaAdapter.Fill(GetRecord, "PosOnSpecial")

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetRecord: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of the objPerformanceTrace object.

    End Function

    ''' <summary>
    ''' Retrieves the first matching PosOnSpecial record in the table.
    ''' </summary>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="aspParams">The parameters to be used to retrieve the record.</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial

        ' All filters use =. The whole matching set is returned, not only the first row, and an
        ' empty parameter list returns the whole table.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                Dim asWhereClause As New List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If asWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClause.ToArray(), " AND ")
                End If

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Add the parameters.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetRecord = New clsDsPosOnSpecial
                        sdaAdapter.Fill(GetRecord, "PosOnSpecial")

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetRecord: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of the objPerformanceTrace object.

    End Function

    ''' <summary>
    ''' Retrieves the first matching PosOnSpecial record in the table.
    ''' </summary>
    ''' <param name="scConnection">The SQL connection to the database.</param>
    ''' <param name="stTransaction">The SQL transaction.</param>
    ''' <param name="aspParams">The parameters to be used to retrieve the record.</param>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial

        ' String values use LIKE and others use =. A pattern can match many rows, and all of them
        ' are returned.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                Dim asWhereClause As New List(Of String)
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'If value is a string, we use LIKE, otherwise '='
                    If TypeOf spParam.Value Is String Then
                        asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(asWhereClause.ToArray(), " AND ")
                End If

                'Create the command object.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Add the parameters.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the adapter.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'Fill the datatable.
                        GetRecordLike = New clsDsPosOnSpecial
                        sdaAdapter.Fill(GetRecordLike, "PosOnSpecial")

                    End Using 'Disposes of the sdaAdapter object.

                End Using 'Disposes of the scCommand object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetRecord: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of the objPerformanceTrace object.

    End Function

#End Region

#Region "Fill Methods"

    ''' <summary>
    ''' Fills a PosOnSpecial dataset.
    ''' </summary>
    ''' <param name="dsDataSet">The empty DataSet object to be filled.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        ' Opens its own connection from g_strConnectionString, so it takes part in no caller's
        ' transaction. Rows are added to whatever dsDataSet already holds; if the table has a
        ' primary key, matching rows are refreshed instead. A Nothing dataset makes Fill throw,
        ' and the error is wrapped below.
        Using objPerformanceTrace As New modPerformance.TraceObject

            Try

                'Construct the SQL statement.
                Dim strSQL As String
                ' No filter or sort is applied, so every row is read.
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"

                'Create the connection object.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    'Open the connection.
                    scConnection.Open()

                    'Create the command object.
                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        'Assign the parameters collection.
                        scCommand.CommandTimeout = 60

                        'Create the SQL adapter.
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'Fill the DataSet.
                            sdaAdapter.Fill(dsDataSet, "PosOnSpecial")

                        End Using 'Disposes of the sdaAdapter object.

                    End Using 'Disposes of the scCommand object.

                    'Close the connection.
                    scConnection.Close()

                End Using 'Dispose of the scConnection object.

            Catch ex As Threading.ThreadAbortException

                '---Ignore an abort resulting from Response.Redirect.
                '---This is fine and we need to let it bubble up.
                objPerformanceTrace.Exception(ex)
                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)
                ' The wrapped message names Fill, and the inner exception keeps the original
                ' error.
                Throw New ApplicationException("clsDbPosOnSpecial.Fill: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)

            End Try

        End Using 'Ensure disposal of objPerformanceTrace object.


    End Sub

#End Region

    ''' <summary>
    ''' Builds an ORDER BY list from the PosOnSpecial columns named in the given clause, each with an optional ASC or DESC.
    ''' </summary>
    ''' <param name="strOrderBy">The custom ORDER BY clause.</param>
    Private Shared Function BuildOrderBy(ByVal strOrderBy As String) As String

        ' Only these column names can reach the ORDER BY text, and anything else throws. A new
        ' PosOnSpecial column must be added here before callers can sort on it.
        Dim astrColumns() As String = {"ID", "ProductCode", "DateStart", "DateEnd", "PriceIncTax", "Enabled", "IsDeleted"}
        Dim astrParts As New List(Of String)
        ' A null or empty clause splits into one empty item, which has no tokens and throws. Every
        ' Sort method therefore needs at least one column, and a trailing or doubled comma throws
        ' the same way.
        For Each strItem As String In If(strOrderBy, String.Empty).Split(","c)
            ' Spaces and tabs both separate the column from its direction, and a run of them
            ' counts as one separator.
            Dim astrTokens() As String = strItem.Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' Each comma-separated item must be a column alone or a column followed by one
            ' direction word. A third token, or a blank item, throws.
            If astrTokens.Length < 1 OrElse astrTokens.Length > 2 Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            Dim strColumn As String = astrTokens(0)
            ' Brackets are removed only when both are present. "[DateEnd]" becomes DateEnd, while
            ' "[DateEnd" keeps its bracket and then fails the column match.
            If strColumn.Length >= 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then strColumn = strColumn.Substring(1, strColumn.Length - 2)
            ' The match ignores case, but the output uses the spelling from the list, so
            ' "productcode" is emitted as [ProductCode].
            Dim strMatch As String = Array.Find(astrColumns, Function(s As String) String.Equals(s, strColumn, StringComparison.OrdinalIgnoreCase))
            If strMatch Is Nothing Then Throw New ApplicationException("Invalid ORDER BY column: " & astrTokens(0))
            ' The bracketed name comes from the list entry, never from the caller's text.
            Dim strPart As String = "[" & strMatch & "]"
            If astrTokens.Length = 2 Then
                ' The direction is upper-cased, so "desc" is accepted and emitted as DESC. With no
                ' direction the server default, ascending, applies.
                Dim strDirection As String = astrTokens(1).ToUpperInvariant()
                If strDirection <> "ASC" AndAlso strDirection <> "DESC" Then Throw New ApplicationException("Invalid ORDER BY direction: " & astrTokens(1))
                strPart &= " " & strDirection
            End If
            astrParts.Add(strPart)
        Next
        ' Example: "dateend desc, [ID]" becomes "[DateEnd] DESC, [ID]".
        Return Join(astrParts.ToArray(), ", ")

    End Function

End Class
