Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbOperatorAccess

#Region " Select "

    ''' <summary>
    ''' Allows only column names, brackets, dots, commas and whitespace (e.g. "[fldOperatorCode] DESC, fldAccessID") in an ORDER BY clause.
    ''' </summary>
    Private Shared Function ValidateOrderByClause(ByVal strOrderBy As String) As String
        ' Nothing or an empty string gives (SELECT NULL), a sort in no set order.
        If String.IsNullOrEmpty(strOrderBy) Then
            Return "(SELECT NULL)"
        End If
        ' Only comma-separated column names, each optionally bracketed or dotted and followed by
        ' ASC or DESC, pass. A clause with ';', quotes, '-', '(', '=' or other words throws here, before any
        ' connection opens. Text that passes can still be invalid SQL. The server then rejects it,
        ' and the error is wrapped like any other failure.
        If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The clause is returned exactly as given, with nothing quoted or rewritten.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Retrieves operatoraccess based on the given parameters.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim ds As clsDsOperatorAccess

            Try
                ' The ORDER BY text is checked while the query string is built, so a rejected
                ' clause throws before the connection opens.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] ORDER BY " & ValidateOrderByClause(strOrderBy)

                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Sixty seconds, twice the SqlCommand default of 30.
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsOperatorAccess
                            ' Fill loads into the table named "OperatorAccess" if ds already has
                            ' one. Otherwise it adds a new table under that name.
                            sdaAdapter.Fill(ds, "OperatorAccess")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                ' This handler must stay ahead of Catch ex As Exception. If it were moved below,
                ' the abort would be logged and then wrapped in an ApplicationException instead of
                ' passing up as it is. The runtime also raises ThreadAbortException again at the
                ' end of any handler that catches it.
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                ' The original exception is kept as InnerException and its message is appended, so
                ' the SQL Server error text reaches the caller. The trace object has already
                ' recorded it above.
                Throw (New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            ' Every catch path throws, so ds is returned only after Fill has assigned it.
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Retrieves operatoraccess based on the given parameters.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim ds As clsDsOperatorAccess

            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                ' Get the params for the where clause
                For Each aspParam In aspParams
                    ' Every parameter is checked before the connection opens, so one misnamed
                    ' parameter fails the whole call without a database round trip. A Nothing
                    ' entry in the ParamArray fails here with NullReferenceException, which is
                    ' wrapped below.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' Lets check first that all parameters are named properly
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The column name is the parameter name with '@' trimmed from both ends. For
                    ' example, "@fldAccessID" becomes "[fldAccessID] = @fldAccessID". Every
                    ' parameter name must therefore match a column of OperatorAccess, or the
                    ' server rejects the query.
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    ' Conditions are joined with AND, so each extra parameter narrows the result.
                    ' With no parameters there is no WHERE clause and the whole table is read.
                    strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
                End If


                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The caller's SqlParameter objects are attached to this command as they
                        ' are. A SqlParameter can belong to only one parameter collection at a
                        ' time, so passing one that another command already holds throws
                        ' ArgumentException. Each call needs its own parameter objects.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsOperatorAccess
                            sdaAdapter.Fill(ds, "OperatorAccess")
                        End Using

                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                ' Callers see an ApplicationException for every database or validation failure,
                ' with the original error available as InnerException.
                Throw (New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Retrieves operatoraccess based on the given parameters.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim ds As clsDsOperatorAccess

            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                ' Get the params for the where clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' Lets check first that all parameters are named properly
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
                End If

                ' ORDER BY has to come after the WHERE clause. A rejected clause throws before any
                ' connection opens.
                strSQL &= " ORDER BY " & ValidateOrderByClause(strOrderBy)

                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsOperatorAccess
                            sdaAdapter.Fill(ds, "OperatorAccess")
                        End Using

                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw (New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Retrieves operatoraccess based on the given parameters.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim ds As clsDsOperatorAccess

            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                ' Get the params for the where clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' Lets check first that all parameters are named properly
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Only String values get LIKE, so the caller puts any % or _ wildcards into
                    ' the value itself. A string without wildcards behaves as an exact match. Any
                    ' other value type, including DBNull, is compared with = instead.
                    If TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
                End If


                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsOperatorAccess
                            sdaAdapter.Fill(ds, "OperatorAccess")
                        End Using

                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw (New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Retrieves operatoraccess based on the given parameters.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim ds As clsDsOperatorAccess

            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                ' Get the params for the where clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' Lets check first that all parameters are named properly
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Same rule as the unsorted variant: String values use LIKE and everything
                    ' else uses =.
                    If TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
                End If

                ' The sort is applied after the mixed LIKE and = conditions.
                strSQL &= " ORDER BY " & ValidateOrderByClause(strOrderBy)

                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsOperatorAccess
                            sdaAdapter.Fill(ds, "OperatorAccess")
                        End Using

                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw (New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Retrieves operatoraccess by code.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64) As clsDsOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim ds As clsDsOperatorAccess

            Try
                ' Both key columns must match. The dataset comes back empty when no row has this
                ' pair.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue takes the SQL type from the .NET type, so Int16 is sent as
                        ' smallint and Int64 as bigint.
                        scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsOperatorAccess
                            sdaAdapter.Fill(ds, "OperatorAccess")
                        End Using

                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw (New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Retrieves operatoraccess by code.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64) As clsDsOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim ds As clsDsOperatorAccess

            Try
                ' Both key columns are filtered as well as sorted, so the sort only orders rows
                ' that share this pair.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID ORDER BY " & ValidateOrderByClause(strOrderBy)

                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsOperatorAccess
                            sdaAdapter.Fill(ds, "OperatorAccess")
                        End Using

                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw (New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Retrieves operatoraccess by code.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64) As clsDsOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim ds As clsDsOperatorAccess

            Try
                ' This is the same query as GetDataSet(Int16, Int64), and the result is also a
                ' dataset that is empty when the pair is absent. Only the error text differs.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsOperatorAccess
                            sdaAdapter.Fill(ds, "OperatorAccess")
                        End Using

                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw (New ApplicationException("clsDbOperatorAccess.GetRecord: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Retrieves operatoraccess based on the given parameters.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim ds As clsDsOperatorAccess

            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                ' Get the params for the where clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' Lets check first that all parameters are named properly
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                ' With no parameters this reads every row of the table, even though it is called
                ' GetRecord.
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
                End If


                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsOperatorAccess
                            sdaAdapter.Fill(ds, "OperatorAccess")
                        End Using

                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw (New ApplicationException("clsDbOperatorAccess.GetRecord: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Retrieves operatoraccess based on the given parameters.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim ds As clsDsOperatorAccess

            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                ' Get the params for the where clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' Lets check first that all parameters are named properly
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next

                ' LIKE conditions can match many rows, and all of them are returned in the
                ' dataset.
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
                End If


                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsOperatorAccess
                            sdaAdapter.Fill(ds, "OperatorAccess")
                        End Using

                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw (New ApplicationException("clsDbOperatorAccess.GetRecord: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Returns one clsDrOperatorAccess from the given SqlConnection.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim dr As clsDrOperatorAccess = Nothing

            Try
                ' There is no WHERE or ORDER BY, so the returned row is whichever one the server
                ' sends first.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                ' The caller owns the connection, and it is neither disposed nor left changed
                ' here. Fill opens a closed connection and closes it again afterwards, and it
                ' leaves an already open connection open.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtOperatorAccess
                            ' Fill without a table name loads straight into dt, so no DataSet is
                            ' involved.
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' The cast holds only if clsDtOperatorAccess creates its rows as
                                ' clsDrOperatorAccess. Otherwise it throws InvalidCastException,
                                ' which is wrapped below.
                                dr = CType(dt.Rows(0), clsDrOperatorAccess)
                            End If
                        End Using
                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                ' The same wrapping applies when the caller's connection is broken or cannot be
                ' opened by Fill.
                Throw (New ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            ' This is Nothing when the table is empty, so callers must check it before use.
            Return dr
        End Using
    End Function

    ''' <summary>
    ''' Returns one row from the given SqlConnection
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim dr As clsDrOperatorAccess = Nothing

            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                ' Get the params for the where clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' Lets check first that all parameters are named properly
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
                End If

                ' The caller's connection is used as it is, which lets this query run inside
                ' whatever state the caller has set on that connection.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtOperatorAccess
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' Only the first matching row is kept. Any further matches are
                                ' read but discarded.
                                dr = CType(dt.Rows(0), clsDrOperatorAccess)
                            End If
                        End Using
                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw (New ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return dr
        End Using
    End Function

    ''' <summary>
    ''' Returns one row from the given SqlConnection
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrOperatorAccess
        Using t As New modPerformance.TraceObject()
            Dim dr As clsDrOperatorAccess = Nothing

            Try
                Dim aspParam As SqlParameter
                Dim lstWhere As New List(Of String)
                Dim strSQL As String

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                ' Get the params for the where clause
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' Lets check first that all parameters are named properly
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Several rows can satisfy a LIKE condition, but only the first one the server
                    ' returns is kept.
                    If TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", lstWhere.ToArray())
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtOperatorAccess
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' Nothing is returned when no row matches any of the patterns.
                                dr = CType(dt.Rows(0), clsDrOperatorAccess)
                            End If
                        End Using
                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                t.Exception(ex1)
                ' Leave this Throw in here... ThreadAbortException is thrown by Response.Redirect, this way we make sure not to catch it, 
                ' but simply to pass it along.
                Throw
            Catch ex As Exception
                t.Exception(ex)
                Throw (New ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex))
            End Try

            Return dr
        End Using
    End Function

#End Region


End Class
