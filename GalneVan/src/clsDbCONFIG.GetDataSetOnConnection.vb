Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCONFIG
    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataTable
    ''' with the given sort order
    ''' </summary>
    ''' <param name="strOrderBy">The sort expression, e.g. "Column1, Column2 DESC"</param>
    ''' <param name="scConnection">An open database connection</param>
    ''' <returns>A strongly-typed DataTable</returns>
    ''' <remarks>No WHERE clause is applied to the SELECT statement</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtCONFIG

        ' Reads the whole table sorted by strOrderBy. The trace object wraps the entire call, so
        ' it is disposed on return and on rethrow alike, always after any Exception call below.
        Using objPerfTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String
                ' strOrderBy is pasted into the SQL text verbatim, so it must be a valid ORDER BY
                ' list over the selected columns, e.g. "[fldConfigKey] DESC". An empty string
                ' leaves "ORDER BY" with nothing after it, and the query fails with a wrapped
                ' error.
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG] " _
                    & "ORDER BY " & strOrderBy

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Five seconds, well below the ADO.NET default of 30. A slower read raises a
                    ' SqlException timeout, which the general Catch wraps.
                    scCommand.CommandTimeout = 5

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data table
                        Dim dtPopulate As New clsDtCONFIG

                        ' Fill the data table
                        sdaAdapter.Fill(dtPopulate)

                        ' Fill maps result columns to the typed table by name, so the selected
                        ' column names must stay in step with clsDtCONFIG; a name the table lacks
                        ' is added as an extra untyped column. The filled table holds its own
                        ' rows, so disposing the command and adapter on return does not empty it.
                        Return dtPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException

                ' This clause must stay ahead of the general Catch. Otherwise the abort would be
                ' wrapped, and the runtime raises a ThreadAbortException again at the end of any
                ' catch block anyway, so the wrapper would be lost.
                objPerfTrace.Exception(exThread)

                ' A bare Throw keeps the original stack trace.
                Throw

            Catch ex As Exception

                ' Traced before wrapping, so the record holds the original exception rather than
                ' the ApplicationException.
                objPerfTrace.Exception(ex)

                ' The original exception is kept as InnerException; callers that need the
                ' SqlException details read it there.
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataTable
    ''' Each parameter provides a value 
    ''' in the WHERE clause of the SELECT statement
    ''' </summary>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="aspParams">WHERE clause parameters</param>
    ''' <returns>A strongly-typed DataTable</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCONFIG

        ' Equality filter: each parameter becomes one "[column] = @column" test, and all tests are
        ' joined with AND, so a row must match every value.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String

                Dim asParam As SqlParameter
                Dim listWhere As New List(Of String)

                ' Construct the SELECT statement by iterating through the parameters
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG]"

                ' Every parameter is checked before the query runs. A name without "@" throws
                ' here, and because the throw sits inside the Try, callers receive it wrapped by
                ' the general Catch, after the message prefix.
                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    End If
                    ' The column name is the parameter name with "@" trimmed from both ends, e.g.
                    ' "@fldConfigValue" gives "[fldConfigValue] = @fldConfigValue".
                    listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & asParam.ParameterName)
                Next

                If listWhere.Count > 0 Then
                    ' The guard keeps an empty parameter list from leaving a bare " WHERE ", so no
                    ' parameters means every row. With two parameters the text ends "WHERE
                    ' [fldConfigKey] = @fldConfigKey AND [fldConfigValue] = @fldConfigValue".
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' These SqlParameter objects are attached to this command. A SqlParameter can
                    ' belong to only one SqlParameterCollection, so each call needs parameter
                    ' objects that are not already in another command's collection.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data table
                        Dim dtPopulate As New clsDtCONFIG

                        ' Fill the data table
                        sdaAdapter.Fill(dtPopulate)

                        Return dtPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataTable
    ''' Each parameter provides a value 
    ''' in the WHERE clause of the SELECT statement
    ''' </summary>
    ''' <param name="strOrderBy">The sort expression, e.g. "Column1, Column2 DESC"</param>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="aspParams">WHERE clause parameters</param>
    ''' <returns>A strongly-typed DataTable</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCONFIG

        ' Same equality filter as the unsorted overload, followed by strOrderBy.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String

                Dim asParam As SqlParameter
                Dim listWhere As New List(Of String)

                ' Construct the SELECT statement by iterating through the parameters
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG]"

                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    End If
                    listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & asParam.ParameterName)
                Next

                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                ' ORDER BY must come after WHERE in SQL, so it is appended only once the filter is
                ' complete. With "[fldConfigKey]" the text ends "WHERE [fldConfigKey] =
                ' @fldConfigKey ORDER BY [fldConfigKey]".
                strSQL &= " ORDER BY " & strOrderBy

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data table
                        Dim dtPopulate As New clsDtCONFIG

                        ' Fill the data table
                        sdaAdapter.Fill(dtPopulate)

                        Return dtPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataTable
    ''' The WHERE clause of the SELECT statement is constructed from
    ''' each parameter 
    ''' - String values in the WHERE clause uses LIKE, e.g. [fld] LIKE 'value'
    ''' - All other types use equals, e.g. [fld] = value
    ''' </summary>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="aspParams">WHERE clause parameters</param>
    ''' <returns>A strongly-typed DataTable</returns>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCONFIG

        ' Mixed filter: parameters with String values are matched with LIKE, all others with "=",
        ' and the tests are joined with AND.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String

                Dim asParam As SqlParameter
                Dim listWhere As New List(Of String)

                ' Construct the SELECT statement by iterating through the parameters
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG]"

                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    End If

                    ' The choice rests on the runtime type of Value, not on DbType. A Nothing or
                    ' DBNull value is not a String, so it gets "=". LIKE uses only the wildcards
                    ' the caller puts in the value: "POS%" matches every key starting with POS,
                    ' while a value with no % or _ matches much as equality would.
                    If TypeOf asParam.Value Is String Then
                        listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asParam.ParameterName)
                    Else
                        listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & asParam.ParameterName)
                    End If
                Next

                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' String values are passed as they are, so a % or _ inside a value is read as
                    ' a wildcard.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data table
                        Dim dtPopulate As New clsDtCONFIG

                        ' Fill the data table
                        sdaAdapter.Fill(dtPopulate)

                        Return dtPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataTable
    ''' The WHERE clause of the SELECT statement is constructed from
    ''' each parameter 
    ''' - String values in the WHERE clause uses LIKE, e.g. [fld] LIKE 'value'
    ''' - All other types use equals, e.g. [fld] = value
    ''' </summary>
    ''' <param name="strOrderBy">The sort expression, e.g. "Column1, Column2 DESC"</param>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="aspParams">WHERE clause parameters</param>
    ''' <returns>A strongly-typed DataTable</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCONFIG

        ' The LIKE or equality filter of GetDataTableLike, with strOrderBy after the WHERE clause.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String

                Dim asParam As SqlParameter
                Dim listWhere As New List(Of String)

                ' Construct the SELECT statement by iterating through the parameters
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG]"

                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    End If

                    If TypeOf asParam.Value Is String Then
                        listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asParam.ParameterName)
                    Else
                        listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & asParam.ParameterName)
                    End If
                Next

                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                ' With "@fldConfigKey" set to "POS%" and strOrderBy "[fldConfigKey]", the text
                ' ends "WHERE [fldConfigKey] LIKE @fldConfigKey ORDER BY [fldConfigKey]".
                strSQL &= " ORDER BY " & strOrderBy

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data table
                        Dim dtPopulate As New clsDtCONFIG

                        ' Fill the data table
                        sdaAdapter.Fill(dtPopulate)

                        Return dtPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataTable
    ''' based on the primary key
    ''' </summary>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="strfldConfigKey">The fldConfigKey to search for</param>
    ''' <returns>A strongly-typed DataTable containing zero or one DataRow.</returns>
    ''' <remarks>A strongly-typed DataTable containing zero or one row.</remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal strfldConfigKey As String) As clsDtCONFIG

        ' Single-key lookup with "=" only, so wildcard characters in the key are matched
        ' literally.
        Using objPerfTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String

                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG] " _
                    & "WHERE [fldConfigKey] = @fldConfigKey"

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' AddWithValue infers the parameter type from the argument, a String here, so
                    ' the key is sent as nvarchar. A Nothing key leaves the parameter without a
                    ' value, and SQL Server rejects the query; that failure reaches the caller
                    ' wrapped.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data table
                        Dim dtPopulate As New clsDtCONFIG

                        ' Fill the data table
                        sdaAdapter.Fill(dtPopulate)

                        ' A key with no match returns an empty table, not Nothing.
                        Return dtPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataTable
    ''' based on the primary key
    ''' </summary>
    ''' <param name="strOrderBy">The sort expression, e.g. "Column1, Column2 DESC"</param>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="strfldConfigKey">The fldConfigKey to search for</param>
    ''' <returns>A strongly-typed DataTable containing zero or one DataRow.</returns>
    ''' <remarks>A strongly-typed DataTable containing zero or one row.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal strfldConfigKey As String) As clsDtCONFIG

        ' Single-key lookup as in GetDataTable, with strOrderBy appended after the WHERE clause.
        Using objPerfTrace As New modPerformance.TraceObject

            Try
                Dim strSQL As String

                ' The trailing space after "@fldConfigKey " separates the placeholder from ORDER
                ' BY; without it the text would read "@fldConfigKeyORDER BY".
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG] " _
                    & "WHERE [fldConfigKey] = @fldConfigKey " _
                    & "ORDER BY " & strOrderBy

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Same nvarchar inference and Nothing-key failure as the unsorted lookup.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data table
                        Dim dtPopulate As New clsDtCONFIG

                        ' Fill the data table
                        sdaAdapter.Fill(dtPopulate)

                        Return dtPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataSet
    ''' and corresponding strongly-typed DataTable
    ''' </summary>
    ''' <param name="scConnection">An open database connection</param>
    ''' <returns>A strongly-typed DataSet object and CONFIG DataTable</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsCONFIG

        ' Reads the whole table into the typed data set.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG]"

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' The same five-second limit as the DataTable readers.
                    scCommand.CommandTimeout = 5

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data set
                        Dim dsPopulate As New clsDsCONFIG

                        ' Fill the table within the data set
                        sdaAdapter.Fill(dsPopulate, "CONFIG")

                        ' Filling with source table "CONFIG" puts the rows into the data set's
                        ' table of that name. Under any other name, Fill would add a new untyped
                        ' table and leave the typed one empty.
                        Return dsPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                ' The wrapped message carries the GetDataSet prefix; the cause stays in
                ' InnerException.
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataSet
    ''' with the given sort order and a corresponding 
    ''' strongly-typed DataTable
    ''' </summary>
    ''' <param name="strOrderBy">The sort expression, e.g. "Column1, Column2 DESC"</param>
    ''' <param name="scConnection">An open database connection</param>
    ''' <returns>A strongly-typed DataSet object and populated CONFIG DataTable</returns>
    ''' <remarks>No WHERE clause is applied to the SELECT statement</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsCONFIG

        ' Reads the whole table into the typed data set, sorted by strOrderBy.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String
                ' strOrderBy goes into the text verbatim and must be a valid ORDER BY list over
                ' the selected columns.
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG] " _
                    & "ORDER BY " & strOrderBy

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data set
                        Dim dsPopulate As New clsDsCONFIG

                        ' Fill the table within the data set
                        sdaAdapter.Fill(dsPopulate, "CONFIG")

                        ' Fill leaves the caller's open connection open, so the caller owns and
                        ' closes it.
                        Return dsPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataSet
    ''' and corresponding strongly-typed DataTable
    ''' Each parameter provides a value 
    ''' in the WHERE clause of the SELECT statement
    ''' </summary>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="aspParams">WHERE clause parameters</param>
    ''' <returns>A strongly-typed DataSet object and CONFIG DataTable</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG

        ' Equality filter as in GetDataTable with parameters, filling the typed data set instead
        ' of a lone table.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String

                Dim asParam As SqlParameter
                Dim listWhere As New List(Of String)

                ' Construct the SELECT statement by iterating through the parameters
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG]"

                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then
                        ' Thrown before any SQL is sent; the general Catch wraps it with the
                        ' GetDataSet prefix.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    End If
                    listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & asParam.ParameterName)
                Next

                If listWhere.Count > 0 Then
                    ' No parameters means no WHERE clause and every row.
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Each call needs parameter objects not already attached to another command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data set
                        Dim dsPopulate As New clsDsCONFIG

                        ' Fill the table within the data set
                        sdaAdapter.Fill(dsPopulate, "CONFIG")

                        ' Rows land in the data set's "CONFIG" table, found by that name.
                        Return dsPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataSet
    ''' with the given sort order and a corresponding 
    ''' strongly-typed DataTable
    ''' Each parameter provides a value 
    ''' in the WHERE clause of the SELECT statement
    ''' </summary>
    ''' <param name="strOrderBy">The sort expression, e.g. "Column1, Column2 DESC"</param>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="aspParams">WHERE clause parameters</param>
    ''' <returns>A strongly-typed DataSet object and CONFIG DataTable</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG

        ' Equality filter, then strOrderBy, into the typed data set.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String

                Dim asParam As SqlParameter
                Dim listWhere As New List(Of String)

                ' Construct the SELECT statement by iterating through the parameters
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG]"

                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    End If
                    listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & asParam.ParameterName)
                Next

                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                ' Appended only after the WHERE clause, as SQL requires.
                strSQL &= " ORDER BY " & strOrderBy

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data set
                        Dim dsPopulate As New clsDsCONFIG

                        ' Fill the table within the data set
                        sdaAdapter.Fill(dsPopulate, "CONFIG")

                        Return dsPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataSet
    ''' and corresponding strongly-typed DataTable
    ''' The WHERE clause of the SELECT statement is constructed from
    ''' each parameter 
    ''' - String values in the WHERE clause uses LIKE, e.g. [fld] LIKE 'value'
    ''' - All other types use equals, e.g. [fld] = value
    ''' </summary>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="aspParams">WHERE clause parameters</param>
    ''' <returns>A strongly-typed DataSet object and CONFIG DataTable</returns>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG

        ' String-valued parameters use LIKE and all others "=", joined with AND, filling the typed
        ' data set.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String

                Dim asParam As SqlParameter
                Dim listWhere As New List(Of String)

                ' Construct the SELECT statement by iterating through the parameters
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG]"

                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    End If

                    ' Decided by the runtime type of Value, so a Nothing or DBNull value gets "="
                    ' rather than LIKE.
                    If TypeOf asParam.Value Is String Then
                        listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asParam.ParameterName)
                    Else
                        listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & asParam.ParameterName)
                    End If
                Next

                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data set
                        Dim dsPopulate As New clsDsCONFIG

                        ' Fill the table within the data set
                        sdaAdapter.Fill(dsPopulate, "CONFIG")

                        Return dsPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataSet
    ''' with the given sort order and a corresponding 
    ''' strongly-typed DataTable
    ''' The WHERE clause of the SELECT statement is constructed from
    ''' each parameter 
    ''' - String values in the WHERE clause uses LIKE, e.g. [fld] LIKE 'value'
    ''' - All other types use equals, e.g. [fld] = value
    ''' </summary>
    ''' <param name="strOrderBy">The sort expression, e.g. "Column1, Column2 DESC"</param>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="aspParams">WHERE clause parameters</param>
    ''' <returns>A strongly-typed DataSet object and CONFIG DataTable</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG

        ' The LIKE or equality filter of GetDataSetLike, followed by strOrderBy.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String

                Dim asParam As SqlParameter
                Dim listWhere As New List(Of String)

                ' Construct the SELECT statement by iterating through the parameters
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG]"

                For Each asParam In aspParams
                    If Not asParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asParam.ParameterName)
                    End If

                    If TypeOf asParam.Value Is String Then
                        listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asParam.ParameterName)
                    Else
                        listWhere.Add("[" & asParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & asParam.ParameterName)
                    End If
                Next

                If listWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(listWhere.ToArray, " AND ")
                End If

                ' Placed after the WHERE clause; strOrderBy is inserted verbatim.
                strSQL &= " ORDER BY " & strOrderBy

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data set
                        Dim dsPopulate As New clsDsCONFIG

                        ' Fill the table within the data set
                        sdaAdapter.Fill(dsPopulate, "CONFIG")

                        Return dsPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataSet
    ''' and corresponding strongly-typed DataTable
    ''' based on the primary key
    ''' </summary>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="strfldConfigKey">The fldConfigKey to search for</param>
    ''' <returns>A strongly-typed DataSet object and CONFIG DataTable</returns>
    ''' <remarks>The DataTable within the DataSet contains zero or one row.</remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal strfldConfigKey As String) As clsDsCONFIG

        ' Single-key lookup into the typed data set.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG] " _
                    & "WHERE [fldConfigKey] = @fldConfigKey"

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' A Nothing key leaves the parameter without a value and the query fails
                    ' wrapped.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data set
                        Dim dsPopulate As New clsDsCONFIG

                        ' Fill the table within the data set
                        sdaAdapter.Fill(dsPopulate, "CONFIG")

                        ' A key with no match returns the data set with an empty "CONFIG" table.
                        Return dsPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves CONFIG records as a strongly-typed DataSet
    ''' with the given sort order and a corresponding 
    ''' strongly-typed DataTable
    ''' based on the primary key
    ''' </summary>
    ''' <param name="strOrderBy">The sort expression, e.g. "Column1, Column2 DESC"</param>
    ''' <param name="scConnection">An open database connection</param>
    ''' <param name="strfldConfigKey">The fldConfigKey to search for</param>
    ''' <returns>A strongly-typed DataSet object and CONFIG DataTable</returns>
    ''' <remarks>The DataTable within the DataSet contains zero or one row.</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal strfldConfigKey As String) As clsDsCONFIG

        ' Single-key lookup into the typed data set, with strOrderBy appended.
        Using objPerfTrace As New modPerformance.TraceObject


            Try
                Dim strSQL As String
                ' The space after "@fldConfigKey " keeps the placeholder apart from ORDER BY.
                strSQL = "SELECT " _
                    & "[fldConfigKey], " _
                    & "[fldConfigValue], " _
                    & "[ConfigDescription] " _
                    & "FROM [CONFIG] " _
                    & "WHERE [fldConfigKey] = @fldConfigKey " _
                    & "ORDER BY " & strOrderBy

                ' Create the command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The key is sent as nvarchar, inferred from the String argument.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    ' Create the data adapter
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' Create the data set
                        Dim dsPopulate As New clsDsCONFIG

                        ' Fill the table within the data set
                        sdaAdapter.Fill(dsPopulate, "CONFIG")

                        Return dsPopulate

                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objPerfTrace.Exception(exThread)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " _
                    & ex.Message, ex)

            End Try

        End Using

    End Function

End Class
