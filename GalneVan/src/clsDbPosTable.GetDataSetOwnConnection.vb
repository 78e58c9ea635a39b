Option Strict On
Option Explicit On
Option Infer Off

Imports Valtatia.Logging
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosTable

    '******************************************************************************************************
    '*  Code to query data from database
    '*  Use SQL Server .NET Data Provider to access the database
    '*  This namespace is explicitly supported by SQL Server
    '******************************************************************************************************

#Region " Retrieve data "

    ' SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder]

#Region " Get datasets "

    ''' <summary>
    ''' GetDataSet : retrieve all pertinent columns and ALL rows from table [PosTable]
    ''' </summary>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetDataSet() As clsDsPosTable

        ' The trace object spans the whole call, so its timing covers opening the connection,
        ' running the query and filling the dataset. Exceptions are logged through it before they
        ' leave.
        Using oTrace As New modPerformance.TraceObject()

            ' Only the Try assigns this, and every failure path throws. The Return therefore never
            ' hands back Nothing, and a query with no rows gives an empty dataset. Fill targets
            ' the name "PosTable", which must match the typed table in clsDsPosTable. With any
            ' other name, Fill would add a separate untyped table instead.
            Dim dsResults As clsDsPosTable

            Try
                '* Create sql string
                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    ' The Using closes this connection even when Fill throws. The explicit Close
                    ' below only runs on the normal path.
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' A query that runs past this limit raises a SqlException, which the catch
                        ' below wraps like any other failure.
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                ' An abort is logged and rethrown unchanged rather than wrapped, so callers see a
                ' ThreadAbortException and not an ApplicationException.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' Every other failure, including connection, SQL and timeout errors, is rethrown
                ' as an ApplicationException. It keeps the original as InnerException and appends
                ' its message.
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

    ''' <summary>
    ''' GetDataSet : retrieve all pertinent columns and ALL rows from table [PosTable]
    ''' </summary>
    ''' <param name="strOrderBy">Enter a valid ORDER BY clause</param>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosTable

        Using oTrace As New modPerformance.TraceObject()

            Dim dsResults As clsDsPosTable

            ' SafeOrderByClause runs inside the Try. A rejected sort string therefore reaches the
            ' caller as an ApplicationException that wraps the validation error.
            Try
                '* Create sql string
                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] ORDER BY " & SafeOrderByClause(strOrderBy)

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

    ''' <summary>
    ''' GetDataSet : retrieve all columns and rows matching parameters
    ''' </summary>
    ''' <param name="aspParams">Parameters to filter on, these determine which records are returned</param>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable

        ' A call to GetDataSet() with no arguments binds to the parameterless overload above, not
        ' to this one. Passing an empty array here also returns every row.
        Using oTrace As New modPerformance.TraceObject()

            Dim dsResults As clsDsPosTable

            Try
                Dim lstParams As New Generic.List(Of String)        ' for the where clause

                '* Create sql string
                Dim strSQL As String
                strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                '* Enumerate through the params, and create a comma separated list of fields..
                For Each spCurr As SqlParameter In aspParams

                    ' This check runs before CheckSafeParameterName so a missing '@' gets its own
                    ' message. Both checks throw inside the Try, so the caller receives them
                    ' wrapped again in an ApplicationException.
                    If Not spCurr.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    End If
                    ' With its '@' removed, the parameter name doubles as the column name. Every
                    ' parameter must be named after a column of PosTable, e.g. "@Location" filters
                    ' on [Location].
                    CheckSafeParameterName(spCurr.ParameterName)

                    '* Append to lists
                    lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurr.ParameterName)

                Next

                '* Append list of parameters to sql statement
                If lstParams.Count > 0 Then
                    ' Conditions are joined with AND in array order. Parameters bind by name, so
                    ' their order does not change the result. Two parameters give "WHERE
                    ' [Location] = @Location AND [Active] = @Active". With no parameters no WHERE
                    ' is added and every row is returned.
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The caller's SqlParameter objects are added to this command as they are.
                        ' A SqlParameter can belong to only one command's collection at a time,
                        ' and disposing the command does not release it. Reusing the same
                        ' parameter objects in a later call therefore throws, so build new ones
                        ' for each call.
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        '* Add parameters
                        scCommand.Parameters.AddRange(aspParams)

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

    ''' <summary>
    ''' GetDataSet : retrieve all columns and rows matching parameters
    ''' </summary>
    ''' <param name="strOrderBy">Enter a valid ORDER BY clause</param>
    ''' <param name="aspParams">Params to filter on, these determine which records are returned</param>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable

        Using oTrace As New modPerformance.TraceObject()

            Dim dsResults As clsDsPosTable

            Try
                Dim lstParams As New Generic.List(Of String)        ' for the where clause

                '* Create sql string
                Dim strSQL As String
                ' The parameter rules match GetDataSet(ParamArray). The sort text is checked by
                ' SafeOrderByClause before it is appended.
                strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                '* Enumerate through the params, and create a comma separated list of fields..
                For Each spCurr As SqlParameter In aspParams

                    If Not spCurr.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    End If
                    CheckSafeParameterName(spCurr.ParameterName)

                    '* Append to lists
                    lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurr.ParameterName)

                Next

                '* Append list of parameters to sql statement
                If lstParams.Count > 0 Then
                    ' WHERE must be complete before ORDER BY is appended below, because T-SQL
                    ' requires that order.
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                ' Add sort clause
                strSQL = strSQL & " ORDER BY " & SafeOrderByClause(strOrderBy)

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        '* Add parameters
                        scCommand.Parameters.AddRange(aspParams)

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

    ''' <summary>
    ''' GetDataSet : retrieve all columns and rows matching parameters
    ''' </summary>
    ''' <param name="aspParams">Params (String) to filter on, these determine which records are returned</param>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable

        Using oTrace As New modPerformance.TraceObject()

            Dim dsResults As clsDsPosTable

            Try
                Dim lstParams As New Generic.List(Of String)        ' for the where clause

                '* Create sql string
                Dim strSQL As String
                ' Each name must be '@' plus a PosTable column. String values are matched with
                ' LIKE, and all other values with "=".
                strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                '* Enumerate through the params, and create a comma separated list of fields..
                For Each spCurr As SqlParameter In aspParams

                    If Not spCurr.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    End If
                    CheckSafeParameterName(spCurr.ParameterName)

                    '* Append to lists
                    If TypeOf spCurr.Value Is [String] Then
                        ' Only a Value whose runtime type is String gets LIKE, so the caller
                        ' supplies any wildcards. "T%" matches values starting with T, and a value
                        ' without wildcards behaves like an exact match. The test looks at Value,
                        ' not SqlDbType, so a SqlString or DBNull value takes the "=" branch.
                        lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurr.ParameterName) ' use like for string parameters
                    Else
                        ' Non-string values such as a Capacity number or an Active flag are
                        ' compared with "=". A DBNull value produces "= NULL", which matches no
                        ' row under the default ANSI_NULLS setting.
                        lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurr.ParameterName)
                    End If

                Next

                '* Append list of parameters to sql statement
                If lstParams.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        '* Add parameters
                        scCommand.Parameters.AddRange(aspParams)

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

    ''' <summary>
    ''' GetDataSet : retrieve all columns and rows matching parameters
    ''' </summary>
    ''' <param name="strOrderBy">Enter a valid ORDER BY clause</param>
    ''' <param name="aspParams">Params (String) to filter on, these determine which records are returned</param>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable

        Using oTrace As New modPerformance.TraceObject()

            Dim dsResults As clsDsPosTable

            Try
                Dim lstParams As New Generic.List(Of String)        ' for the where clause

                '* Create sql string
                Dim strSQL As String
                ' The parameter rules match GetDataSetLike, and ORDER BY is added after WHERE.
                strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                '* Enumerate through the params, and create a comma separated list of fields..
                For Each spCurr As SqlParameter In aspParams

                    If Not spCurr.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    End If
                    CheckSafeParameterName(spCurr.ParameterName)

                    '* Append to lists
                    If TypeOf spCurr.Value Is [String] Then
                        ' This uses the same LIKE rule as GetDataSetLike. Only String values get
                        ' LIKE, and the caller supplies the wildcards.
                        lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurr.ParameterName) ' use like for string parameters
                    Else
                        lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurr.ParameterName)
                    End If

                Next

                '* Append list of parameters to sql statement
                If lstParams.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                ' Add sort clause
                strSQL = strSQL & " ORDER BY " & SafeOrderByClause(strOrderBy)

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        '* Add parameters
                        scCommand.Parameters.AddRange(aspParams)

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

    ''' <summary>
    ''' GetDataSet : retrieve the selected columns and rows 
    ''' </summary>
    ''' <param name="guidPosTableID">Value to filter on, this determines which records are returned</param>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetDataSet(ByVal guidPosTableID As Guid) As clsDsPosTable

        Using oTrace As New modPerformance.TraceObject()

            Dim dsResults As clsDsPosTable

            Try
                '* Create sql string
                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID"

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' AddWithValue infers uniqueidentifier from the Guid. When no row has this
                        ' id, the result is an empty dataset, not Nothing.
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        ' @PosTableID
                        scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

    ''' <summary>
    ''' GetDataSet : retrieve the selected columns and rows 
    ''' </summary>
    ''' <param name="strOrderBy">Enter a valid ORDER BY clause</param>
    ''' <param name="guidPosTableID">Value to filter on, this determines which records are returned</param>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPosTableID As Guid) As clsDsPosTable

        Using oTrace As New modPerformance.TraceObject()

            Dim dsResults As clsDsPosTable

            ' SafeOrderByClause is evaluated inside the Try, so an invalid sort string fails
            ' before any connection is opened.
            Try
                '* Create sql string
                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID" & " ORDER BY " & SafeOrderByClause(strOrderBy)

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        ' @PosTableID
                        scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetDataSet: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

#End Region

#Region " Get record/s "

    ''' <summary>
    ''' GetRecord : retrieve the selected columns and row based on PK
    ''' </summary>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetRecord(ByVal guidPosTableID As Guid) As clsDsPosTable

        Using oTrace As New modPerformance.TraceObject()

            Dim dsResults As clsDsPosTable

            ' This runs the same query as GetDataSet(Guid); only the method named in the error
            ' message differs.
            Try
                '* Create sql string
                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID"

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        ' @PosTableID
                        scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetRecord: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

    ''' <summary>
    ''' GetRecord : Retrieve the selected columns and rows that match the passed parameters (AND)
    ''' </summary>
    ''' <param name="aspParams">Params to filter on, these determine which records are returned</param>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable

        Using oTrace As New modPerformance.TraceObject()

            Dim dsResults As clsDsPosTable

            ' Despite the name, this returns every matching row, and every row when no parameter
            ' is passed. A call to GetRecord() with no arguments binds to this overload.
            Try
                Dim lstParams As New Generic.List(Of String)        ' for the where clause

                '* Create sql string
                Dim strSQL As String
                strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                '* Enumerate through the params, and create a comma separated list of fields..
                For Each spCurr As SqlParameter In aspParams

                    If Not spCurr.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    End If
                    CheckSafeParameterName(spCurr.ParameterName)

                    '* Append to lists
                    lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurr.ParameterName)

                Next

                '* Append list of parameters to sql statement
                If lstParams.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        '* Add parameters
                        scCommand.Parameters.AddRange(aspParams)

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetRecord: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

    ''' <summary>
    ''' GetRecordLike : Retrieve the selected columns and rows that match the passed parameters (AND) 
    ''' </summary>
    ''' <param name="aspParams">String parameter values to filter on, these determine which records are returned</param>
    ''' <returns>clsDsPosTable containing requested data</returns>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTable

        Using oTrace As New modPerformance.TraceObject()

            Dim dsResults As clsDsPosTable

            ' String values are matched with LIKE and all others with "=". As with GetRecord, this
            ' can return many rows.
            Try
                Dim lstParams As New Generic.List(Of String)        ' for the where clause

                '* Create sql string
                Dim strSQL As String
                strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                '* Enumerate through the params, and create a comma separated list of fields..
                For Each spCurr As SqlParameter In aspParams

                    If Not spCurr.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    End If
                    CheckSafeParameterName(spCurr.ParameterName)

                    '* Append to lists
                    If TypeOf spCurr.Value Is [String] Then
                        ' The caller supplies any wildcards; a string without them behaves like an
                        ' exact match.
                        lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurr.ParameterName) ' use like for string parameters
                    Else
                        lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurr.ParameterName)
                    End If

                Next

                '* Append list of parameters to sql statement
                If lstParams.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                '* Create connection
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    '* Create command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60               ' 60 second timeout

                        '* Add parameters
                        scCommand.Parameters.AddRange(aspParams)

                        '* Create a data adapter based on this command object
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            '* Create dataset object
                            dsResults = New clsDsPosTable
                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dsResults, "PosTable")

                        End Using  ' sdaAdapter
                    End Using   ' scCommand

                    scConnection.Close()

                End Using       ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetRecord: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return dsResults

        End Using

    End Function

    ''' <summary>
    ''' GetDataRow : Retrieve the selected columns and row into a data row, or nothing if no match exists.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbPosTable.clsDrPosTable

        ' The caller owns scConnection, and this method never disposes it. Fill opens a closed
        ' connection for the call and closes it again, and leaves an already open connection open.
        Using oTrace As New modPerformance.TraceObject()

            ' This stays Nothing when the query returns no rows. When several rows come back, only
            ' the first is kept.
            Dim drResults As clsDbPosTable.clsDrPosTable = Nothing

            Try
                '* Create sql string
                Dim strSQL As String
                ' There is no WHERE and no ORDER BY, so the returned row is whichever one the
                ' server sends first, and which row that is is not defined.
                strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                '* Create command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60               ' 60 second timeout

                    '* Create a data adapter based on this command object
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        '* Create dataset object
                        Using dtResults As New clsDbPosTable.clsDtPosTable()

                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dtResults)

                            '* Get requested row and leave
                            If dtResults.Rows.Count > 0 Then drResults = CType(dtResults.Rows(0), clsDbPosTable.clsDrPosTable)

                        End Using  ' dtResults
                    End Using  ' sdaAdapter
                End Using   ' scCommand

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetDataRow: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return drResults

        End Using

    End Function

    ''' <summary>
    ''' GetDataRow : Retrieve the selected columns and row that matches the passed parameters into a data row, or nothing if no match exists.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosTable.clsDrPosTable

        ' The connection ownership and the parameter rules match the overload above and
        ' GetDataSet(ParamArray).
        Using oTrace As New modPerformance.TraceObject()

            Dim drResults As clsDbPosTable.clsDrPosTable = Nothing

            Try
                Dim lstParams As New List(Of String)        ' for the where clause

                '* Create sql string
                Dim strSQL As String
                strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                '* Enumerate through the params, and create a comma separated list of fields..
                For Each spCurr As SqlParameter In aspParams

                    If Not spCurr.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    End If
                    CheckSafeParameterName(spCurr.ParameterName)

                    '* Append to lists
                    lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurr.ParameterName)

                Next

                '* Append list of parameters to sql statement
                If lstParams.Count > 0 Then
                    ' Several rows may match. Only the first is returned, and with no ORDER BY its
                    ' choice is not defined.
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                '* Create command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60               ' 60 second timeout

                    '* Add parameters
                    scCommand.Parameters.AddRange(aspParams)

                    '* Create a data adapter based on this command object
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        '* Create dataset object
                        Using dtResults As New clsDbPosTable.clsDtPosTable()

                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dtResults)

                            '* Get requested row and leave
                            If dtResults.Rows.Count > 0 Then drResults = CType(dtResults.Rows(0), clsDbPosTable.clsDrPosTable)

                        End Using  ' dtResults
                    End Using  ' sdaAdapter
                End Using   ' scCommand

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetDataRow: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return drResults

        End Using

    End Function

    ''' <summary>
    ''' GetDataRowLike : Retrieve the selected columns and row that matches the passed parameters into a data row, or nothing if no match exists.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosTable.clsDrPosTable

        ' The caller owns the connection, as in GetDataRow. String values are matched with LIKE
        ' and all others with "=".
        Using oTrace As New modPerformance.TraceObject()

            Dim drResults As clsDbPosTable.clsDrPosTable = Nothing

            Try
                Dim lstParams As New List(Of String)        ' for the where clause

                '* Create sql string
                Dim strSQL As String
                strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                '* Enumerate through the params, and create a comma separated list of fields..
                For Each spCurr As SqlParameter In aspParams

                    If Not spCurr.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurr.ParameterName)
                    End If
                    CheckSafeParameterName(spCurr.ParameterName)

                    '* Append to lists
                    If TypeOf spCurr.Value Is [String] Then
                        ' A pattern such as "T%" can match many rows, and only the first one
                        ' returned by the server is kept.
                        lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurr.ParameterName) ' use like for string parameters
                    Else
                        lstParams.Add("[" & spCurr.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurr.ParameterName)
                    End If

                Next

                '* Append list of parameters to sql statement
                If lstParams.Count > 0 Then
                    ' With no parameters, no WHERE is added and the first row of the whole table
                    ' is returned.
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                '* Create command object
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60               ' 60 second timeout

                    '* Add parameters
                    scCommand.Parameters.AddRange(aspParams)

                    '* Create a data adapter based on this command object
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        '* Create dataset object
                        Using dtResults As New clsDbPosTable.clsDtPosTable()

                            '* Fill the dataset with schema information and data
                            sdaAdapter.Fill(dtResults)

                            '* Get requested row and leave
                            If dtResults.Rows.Count > 0 Then drResults = CType(dtResults.Rows(0), clsDbPosTable.clsDrPosTable)

                        End Using  ' dtResults
                    End Using  ' sdaAdapter
                End Using   ' scCommand

            Catch ex1 As Threading.ThreadAbortException
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTable.GetDataRow: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
            End Try

            Return drResults

        End Using

    End Function

#End Region

#End Region

#Region " SQL safety "

    ''' <summary>
    ''' Accepts only a comma separated list of this table's columns, each optionally followed by ASC or DESC.
    ''' </summary>
    Private Shared Function SafeOrderByClause(ByVal strOrderBy As String) As String

        ' Each item must be one of this table's six columns. It may have a [PosTable]. prefix,
        ' optional brackets and an optional ASC or DESC. Items are separated by commas, and the
        ' whole string must match. The match ignores case. For example "[Name] DESC, SortOrder"
        ' passes. An expression, a function call, a semicolon or a column of another table fails.
        Dim strItem As String = "\s*(\[?PosTable\]?\.)?\[?(PosTableID|Location|Name|Capacity|Active|SortOrder)\]?(\s+(ASC|DESC))?\s*"

        ' Nothing is tested first because Regex.IsMatch throws on a null input, and OrElse keeps
        ' the regex from ever seeing it. An empty or blank string contains no column and is
        ' rejected, so every sorted call needs at least one column.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^" & strItem & "(," & strItem & ")*$", RegexOptions.IgnoreCase) Then
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If

        ' The caller's text is returned unchanged, spacing and case included, and is placed
        ' directly after ORDER BY in the statement. Only the pattern above controls what can reach
        ' that position.
        Return strOrderBy

    End Function

    ''' <summary>
    ''' Accepts only parameter names made of letters, digits and underscores after the leading '@'.
    ''' </summary>
    Private Shared Sub CheckSafeParameterName(ByVal strParameterName As String)

        ' The name is pasted into the SQL text twice, once as the bracketed column and once as the
        ' parameter marker. It may therefore hold only letters, digits and underscores, and may
        ' not start with a digit. "@Capacity" becomes "[Capacity] = @Capacity". A well-formed name
        ' that is not a column of PosTable passes here and fails at the server.
        If Not Regex.IsMatch(strParameterName, "^@[A-Za-z_][A-Za-z0-9_]*$") Then
            Throw New ApplicationException("Invalid parameter name. Parameter: " & strParameterName)
        End If

    End Sub

#End Region

End Class
